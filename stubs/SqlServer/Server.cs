// Stand-in for Microsoft SQL Server: the server itself. Keeps the catalog of databases (master.mdf,
// an SQLite file in the data directory: name -> SQLite file, attached or created), the logins, the
// sessions, and opens SQLite connections with the T-SQL functions registered.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public sealed class Server
    {
        public readonly Settings Settings;
        public string DataDirectory => Settings.DataDirectory;
        public readonly string Name = "127.0.0.1";
        public readonly string Version = "Microsoft SQL Server 2012 (SP4) - 11.0.7001.0 (X64) (stand-in over SQLite)";
        readonly string _masterPath;
        readonly object _lock = new object();
        readonly Dictionary<int, Session> _sessions = new Dictionary<int, Session>();
        int _nextSpid = 51;
        public readonly ConcurrentDictionary<string, object> LastIdentity = new ConcurrentDictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        readonly ConcurrentDictionary<string, long> _objectIds = new ConcurrentDictionary<string, long>(StringComparer.OrdinalIgnoreCase);
        readonly ConcurrentDictionary<long, (string db, string name)> _objectNames = new ConcurrentDictionary<long, (string, string)>();

        public Server(Settings settings)
        {
            Settings = settings;
            Directory.CreateDirectory(settings.DataDirectory);
            _masterPath = Path.Combine(settings.DataDirectory, "master.mdf");
            using var c = OpenRaw(_masterPath);
            Exec(c, "CREATE TABLE IF NOT EXISTS __databases (name TEXT COLLATE NOCASE PRIMARY KEY, path TEXT, created TEXT, id INTEGER)");
            InitDatabase(c);
        }

        static SqliteConnection OpenRaw(string path)
        {
            var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false, DefaultTimeout = 30 }.ToString());
            c.Open();
            return c;
        }

        static void Exec(SqliteConnection c, string sql, params (string, object)[] ps)
        {
            using var cmd = c.CreateCommand();
            cmd.CommandText = sql;
            foreach (var (k, v) in ps) cmd.Parameters.AddWithValue(k, v ?? DBNull.Value);
            cmd.ExecuteNonQuery();
        }

        static void InitDatabase(SqliteConnection c)
        {
            Exec(c, "PRAGMA journal_mode=DELETE");
            Exec(c, "CREATE TABLE IF NOT EXISTS __procs (name TEXT COLLATE NOCASE PRIMARY KEY, source TEXT)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __identity (tbl TEXT COLLATE NOCASE PRIMARY KEY, col TEXT, seed INTEGER, incr INTEGER)");
        }

        public bool CheckLogin(string user, string password)
        {
            // When no logins are configured, any non-empty user name is accepted with any
            // password. SQL Server always checks the password of a SQL login.
            if (Settings.Logins.Count == 0) return !string.IsNullOrEmpty(user);
            return Settings.Logins.TryGetValue(user, out var p) && p == password;
        }

        // ---------------- catalog

        public List<(string name, long id, string path, DateTime created)> Databases()
        {
            var r = new List<(string, long, string, DateTime)> { ("master", 1, _masterPath, File.GetCreationTime(_masterPath)) };
            lock (_lock)
            {
                using var c = OpenRaw(_masterPath);
                using var cmd = c.CreateCommand();
                cmd.CommandText = "SELECT name, id, path, created FROM __databases ORDER BY id";
                using var rd = cmd.ExecuteReader();
                while (rd.Read()) r.Add((rd.GetString(0), rd.GetInt64(1), rd.GetString(2), Session.ParseDate(rd.GetString(3)) ?? DateTime.Now));
            }
            return r;
        }

        public string PathOf(string db)
        {
            if (db == null) return null;
            db = db.Trim('[', ']');
            foreach (var d in Databases()) if (d.name.Equals(db, StringComparison.OrdinalIgnoreCase)) return d.path;
            return null;
        }

        public string CanonicalName(string db)
        {
            db = db.Trim('[', ']');
            foreach (var d in Databases()) if (d.name.Equals(db, StringComparison.OrdinalIgnoreCase)) return d.name;
            return db;
        }

        public bool DatabaseExists(string db) => PathOf(db) != null;

        void Register(string db, string path)
        {
            lock (_lock)
            {
                using var c = OpenRaw(_masterPath);
                Exec(c, "INSERT INTO __databases (name, path, created, id) VALUES (@n, @p, @c, (SELECT IFNULL(MAX(id), 4) + 1 FROM __databases))",
                    ("@n", db), ("@p", Path.GetFullPath(path)), ("@c", Session.DateText(DateTime.Now)));
            }
        }

        public void Create(string db, string file)
        {
            if (PathOf(db) != null) throw new SqlError(1801, $"Database '{db}' already exists. Choose a different database name.");
            string path = file ?? Path.Combine(DataDirectory, db + ".mdf");
            if (File.Exists(path)) throw new SqlError(5170, $"Cannot create file '{path}' because it already exists. Change the file path or the file name, and retry the operation.");
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            using (var c = OpenRaw(path)) InitDatabase(c);
            Register(db, path);
        }

        public void Attach(string db, string file)
        {
            if (PathOf(db) != null) throw new SqlError(1801, $"Database '{db}' already exists. Choose a different database name.");
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
                throw new SqlError(5120, $"Unable to open the physical file \"{file}\". Operating system error 2: \"2(The system cannot find the file specified.)\".");
            var head = new byte[16];
            using (var fs = File.OpenRead(file)) fs.Read(head, 0, 16);
            // Only a file that starts with the SQLite header passes this check. A real SQL Server
            // data file is therefore refused with 5172, whereas SQL Server attaches its own data
            // files.
            if (System.Text.Encoding.ASCII.GetString(head, 0, 15) != "SQLite format 3")
                throw new SqlError(5172, $"The header for file '{file}' is not a valid database file header.");
            using (var c = OpenRaw(file)) InitDatabase(c);
            Register(db, file);
        }

        public void Detach(string db, Session caller, bool delete)
        {
            string path = PathOf(db) ?? throw new SqlError(3701, $"Cannot detach the database '{db}' because it does not exist.");
            if (db.Equals("master", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3708, "Cannot detach the master database.");
            lock (_lock)
            {
                foreach (var s in _sessions.Values)
                    if (s != caller && string.Equals(s.CurrentDatabase, db, StringComparison.OrdinalIgnoreCase) && !s.Killed)
                        throw new SqlError(3703, $"Cannot {(delete ? "drop" : "detach")} the database '{db}' because it is currently in use.");
                if (caller != null && string.Equals(caller.CurrentDatabase, db, StringComparison.OrdinalIgnoreCase))
                    throw new SqlError(3703, $"Cannot {(delete ? "drop" : "detach")} the database '{db}' because it is currently in use.");
                using (var c = OpenRaw(_masterPath)) Exec(c, "DELETE FROM __databases WHERE name = @n", ("@n", db));
            }
            SqliteConnection.ClearAllPools();
            if (delete)
            {
                try { File.Delete(path); File.Delete(Path.ChangeExtension(path, ".ldf")); } catch (IOException) { }
            }
        }

        /// <summary>ALTER DATABASE ... SET SINGLE_USER WITH ROLLBACK IMMEDIATE: the other sessions on it end.</summary>
        public void KillOthers(string db, Session caller)
        {
            // Sessions are only flagged and told through OnKill. Nothing stops new sessions from
            // opening on the database afterwards, unlike SQL Server's SINGLE_USER, which then lets
            // in one connection at a time.
            lock (_lock)
                foreach (var s in _sessions.Values)
                    if (s != caller && string.Equals(s.CurrentDatabase, db, StringComparison.OrdinalIgnoreCase)) { s.Killed = true; s.OnKill?.Invoke(); }
        }

        public int Register(Session s) { lock (_lock) { int id = _nextSpid++; _sessions[id] = s; return id; } }
        public void Unregister(Session s) { lock (_lock) _sessions.Remove(s.Spid); }
        public List<Session> Sessions() { lock (_lock) return _sessions.Values.ToList(); }

        public long ObjectId(string db, string name)
        {
            string key = db + "." + name;
            return _objectIds.GetOrAdd(key, k =>
            {
                // Ids come from the name's string hash and are kept only in memory. .NET
                // randomizes string hashes per process, so an object's id here can change between
                // runs, unlike SQL Server's object_id, which is stored with the object.
                long id = 1000000 + (Math.Abs(k.ToLowerInvariant().GetHashCode()) % 900000000);
                _objectNames[id] = (db, name);
                return id;
            });
        }

        public (string db, string name)? ObjectName(long id) => _objectNames.TryGetValue(id, out var v) ? v : ((string, string)?)null;

        public SqliteConnection OpenConnection(string path, Session session)
        {
            var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false, DefaultTimeout = 30 }.ToString());
            c.Open();
            Functions.Register(c, this, session);
            return c;
        }
    }
}
