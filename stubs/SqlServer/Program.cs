// Stand-in for Microsoft SQL Server (the database engine the suite reaches through System.Data.SqlClient).
// A small TDS 7.4 endpoint on this machine: it answers Mono's SqlClient (prelogin without encryption,
// SQL login, batches, RPC, transactions) and keeps each database in an SQLite file.
//
// Settings: appsettings.json beside the program (Address, Port, DataDirectory, Logins), overridden by
// the command line: --port N, --address A, --data DIR, --settings FILE, --login user=password.
// An empty Logins list accepts any SQL login; otherwise user and password must match.
// Tool mode: --build-db SCRIPT.sql OUT.mdf  runs a T-SQL script into a new database file and exits.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text.Json;
using System.Threading;

namespace SqlServerStandIn
{
    public sealed class Settings
    {
        public string Address = "127.0.0.1";
        public int Port = 14330;
        public string DataDirectory = "data";
        public Dictionary<string, string> Logins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public static Settings Load(string[] args)
        {
            var s = new Settings();
            string file = Path.Combine(AppContext.BaseDirectory, "appsettings.json");
            for (int i = 0; i < args.Length - 1; i++)
                if (args[i] == "--settings") file = args[i + 1];
            if (File.Exists(file))
            {
                using var doc = JsonDocument.Parse(File.ReadAllText(file));
                var root = doc.RootElement;
                if (root.TryGetProperty("Address", out var a)) s.Address = a.GetString();
                if (root.TryGetProperty("Port", out var p)) s.Port = p.GetInt32();
                if (root.TryGetProperty("DataDirectory", out var d)) s.DataDirectory = d.GetString();
                if (root.TryGetProperty("Logins", out var l) && l.ValueKind == JsonValueKind.Object)
                    foreach (var prop in l.EnumerateObject()) s.Logins[prop.Name] = prop.Value.GetString();
                if (!Path.IsPathRooted(s.DataDirectory))
                    s.DataDirectory = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(file)), s.DataDirectory);
            }
            else if (!Path.IsPathRooted(s.DataDirectory))
                s.DataDirectory = Path.Combine(AppContext.BaseDirectory, s.DataDirectory);
            for (int i = 0; i < args.Length - 1; i++)
            {
                switch (args[i])
                {
                    case "--port": s.Port = int.Parse(args[i + 1]); break;
                    case "--address": s.Address = args[i + 1]; break;
                    case "--data": s.DataDirectory = Path.GetFullPath(args[i + 1]); break;
                    case "--login":
                        int eq = args[i + 1].IndexOf('=');
                        s.Logins[args[i + 1].Substring(0, eq)] = args[i + 1].Substring(eq + 1);
                        break;
                }
            }
            return s;
        }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance);
            var settings = Settings.Load(args);
            int b = Array.IndexOf(args, "--build-db");
            if (b >= 0) return BuildDatabase(settings, args[b + 1], args[b + 2]);

            Directory.CreateDirectory(settings.DataDirectory);
            var server = new Server(settings);
            var listener = new TcpListener(IPAddress.Parse(settings.Address), settings.Port);
            listener.Start();
            Console.WriteLine($"SqlServer stand-in listening on {settings.Address}:{settings.Port}, data in {settings.DataDirectory}");
            Console.Out.Flush();
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                client.NoDelay = true;
                var t = new Thread(() => new TdsSession(server, client).Run()) { IsBackground = true };
                t.Start();
            }
        }

        /// <summary>The text of a database's log file (.ldf) written beside it: the stand-in keeps its data in the .mdf alone.</summary>
        const string LogFileText = "Log file of a database of the SQL Server stand-in, which keeps no transaction log.\n";

        // Runs a T-SQL script (GO separated) into a fresh database file; used to make the shipped default.mdf.
        static int BuildDatabase(Settings settings, string script, string outFile)
        {
            string tmp = Path.Combine(Path.GetTempPath(), "sqlstandin_" + Guid.NewGuid().ToString("N"));
            settings.DataDirectory = tmp;
            Directory.CreateDirectory(tmp);
            try
            {
                var server = new Server(settings);
                if (File.Exists(outFile)) File.Delete(outFile);
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(outFile)));
                var session = new Session(server, "sa", "master");
                string name = Path.GetFileNameWithoutExtension(outFile);
                session.ExecuteBatch($"CREATE DATABASE [{name}] ON (FILENAME = N'{Path.GetFullPath(outFile)}')", null, null);
                session.ExecuteBatch($"USE [{name}]", null, null);
                foreach (string batch in Session.SplitGo(File.ReadAllText(script)))
                {
                    var sink = new ResultCollector();
                    session.ExecuteBatch(batch, null, sink);
                    if (sink.Errors.Count > 0)
                    {
                        Console.Error.WriteLine(string.Join(Environment.NewLine, sink.Errors));
                        return 1;
                    }
                }
                session.ExecuteBatch("USE master", null, null);
                session.ExecuteBatch($"EXEC sp_detach_db '{name}'", null, null);
                session.Dispose();
                string ldf = Path.ChangeExtension(outFile, ".ldf");
                // Its log file beside it: the stand-in keeps no log, but a server's log file is never empty (the tools copy it).
                File.WriteAllText(ldf, LogFileText);
                return 0;
            }
            finally
            {
                Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools();
                try { Directory.Delete(tmp, true); } catch { }
            }
        }
    }
}
