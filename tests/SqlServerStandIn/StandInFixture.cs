using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>Starts the SQL Server stand-in (bin/SqlServer/SqlServer.dll) on a free port for the tests of every part that reads a database.</summary>
    public sealed class StandInFixture : IDisposable
    {
        public const string Password = "Stand-in-1";
        public readonly string Root;
        public readonly int Port;
        readonly string _data;
        readonly Process _process;

        public StandInFixture()
        {
            Root = FindRoot();
            string dll = Path.Combine(Root, "bin", "SqlServer", "SqlServer.dll");
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            _data = Path.Combine(Path.GetTempPath(), "sqlstandin-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_data);
            _process = Process.Start(new ProcessStartInfo("dotnet", "\"" + dll + "\" --port " + Port + " --data \"" + _data + "\" --login sa=" + Password)
            {
                UseShellExecute = false,
                // Its output is not taken: an unread pipe that fills would stop the stand-in.
            });
            for (int i = 0; i < 150; i++)
            {
                try
                {
                    using (var c = new TcpClient()) { c.Connect(IPAddress.Loopback, Port); return; }
                }
                catch (SocketException) { Thread.Sleep(200); }
            }
            throw new InvalidOperationException("The SQL Server stand-in did not start on port " + Port);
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

        static string FindRoot()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !File.Exists(Path.Combine(dir.FullName, "MCEGold.sln"))) dir = dir.Parent;
            if (dir == null) throw new InvalidOperationException("MCEGold.sln not found above " + AppDomain.CurrentDomain.BaseDirectory);
            return dir.FullName;
        }

        public void Dispose()
        {
            try { if (!_process.HasExited) _process.Kill(); _process.WaitForExit(5000); } catch (InvalidOperationException) { }
            try { Directory.Delete(_data, true); } catch (IOException) { }
        }
    }
}
