using System;
using System.Diagnostics;
using System.IO;
using System.Data.SqlClient;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    /// <summary>Starts the SQL Server stand-in (out/SqlServer/SqlServer.dll) on a free port for the tests of every part that reads a database.</summary>
    public sealed class StandInFixture : IDisposable
    {
        public const string Password = "Stand-in-1";
        public readonly string Root;
        public readonly int Port;
        readonly string _data;
        readonly Process _process;

        public StandInFixture()
        {
            Root = StandInProcess.FindRoot();
            _data = Path.Combine(Path.GetTempPath(), "sqlstandin-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_data);
            _process = StandInProcess.Start("SQL Server", Path.Combine(Root, "out", "SqlServer", "SqlServer.dll"),
                "--data \"" + _data + "\" --login sa=" + Password, out Port);
        }

        public string ConnectionString(string database, string password = Password) =>
            "Data Source=127.0.0.1," + Port + ";Initial Catalog=" + database + ";User ID=sa;Password=" + password + ";Pooling=false;Connect Timeout=15";

        /// <summary>Creates a database on the stand-in and loads the program's schema (010_pjtConvert/db/MCEGold.sql) into it.</summary>
        public void CreateDatabaseWithSchema(string database)
        {
            using (var master = new SqlConnection(ConnectionString("master")))
            using (var create = new SqlCommand("CREATE DATABASE " + database, master))
            {
                master.Open();
                create.ExecuteNonQuery();
            }
            string script = File.ReadAllText(Path.Combine(Root, "010_pjtConvert", "db", "MCEGold.sql"));
            using (var c = new SqlConnection(ConnectionString(database)))
            {
                c.Open();
                foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                    if (batch.Trim().Length > 0)
                        using (var cmd = new SqlCommand(batch, c)) cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Stops the stand-in and empties the process's SqlClient pools: the program's connections (pooled) to this port would
        /// otherwise be handed to a later test whose stand-in gets the same free port, and fail on their dead socket (Snix_Read).
        /// </summary>
        public void Dispose()
        {
            StandInProcess.Stop(_process, _data);
            SqlConnection.ClearAllPools();
        }
    }
}
