// Stand-in for Microsoft SQL Server: DDL (CREATE/ALTER/DROP of tables, indexes, views, procedures,
// databases), the system procedures the suite calls, BACKUP/RESTORE, and the catalog views
// (sys.*, INFORMATION_SCHEMA.*) built from SQLite's own catalog.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public sealed partial class Session
    {
        /// <summary>
        /// Maps SQL Server DDL, several system procedures, BACKUP/RESTORE and catalog queries onto
        /// a SQLite connection. ExecCreate, ExecAlter and ExecDrop dispatch on the statement's
        /// second token. CreateTable rewrites column definitions into SQLite syntax and records
        /// identity columns in an __identity table, and procedures are stored as source text in
        /// __procs. VirtualTable swaps catalog view names for __v_ temp tables, which Materialize
        /// fills when EnsureVirtual runs.
        /// </summary>
        static readonly HashSet<string> CharTypes = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier", "xml" };

        void ExecCreate(List<Token> t, IResultSink sink)
        {
            int i = 1;
            bool unique = false;
            while (i < t.Count && (t[i].Is("UNIQUE") || t[i].Is("CLUSTERED") || t[i].Is("NONCLUSTERED") || t[i].Is("OR"))) { if (t[i].Is("UNIQUE")) unique = true; i++; }
            string what = t[i].Upper;
            switch (what)
            {
                case "TABLE": CreateTable(t, i + 1, false); Done(sink, null); return;
                case "INDEX": CreateIndex(t, i + 1, unique); Done(sink, null); return;
                case "VIEW": CreateView(t, i + 1); Done(sink, null); return;
                case "PROCEDURE": case "PROC": CreateProcedure(t, i + 1, false); Done(sink, null); return;
                case "DATABASE": CreateDatabase(t, i + 1); Done(sink, null); return;
                // CREATE USER, LOGIN, ROLE, SCHEMA and STATISTICS succeed here without creating
                // anything, and CREATE TRIGGER and CREATE FUNCTION fail, whereas SQL Server
                // creates all of these objects.
                case "USER": case "LOGIN": case "ROLE": case "SCHEMA": case "STATISTICS":
                    Done(sink, null); return;
                case "TRIGGER": case "FUNCTION":
                    throw new SqlError(50000, $"CREATE {what} is not supported by the SQL Server stand-in.");
                default: throw new SqlError(102, $"Incorrect syntax near '{t[i].Text}'.");
            }
        }

        static (List<Token> name, int next) ObjectName(List<Token> t, int i)
        {
            int s = i;
            while (i + 1 < t.Count && t[i + 1].Kind == Tk.Dot) i += 2;
            var parts = t.GetRange(s, i - s + 1).Where(x => x.Kind == Tk.Ident).ToList();
            return (parts, i + 1);
        }

        static string Last(List<Token> name) => name[name.Count - 1].Text;

        internal void CreateTable(List<Token> t, int i, bool temp)
        {
            var (nameParts, next) = ObjectName(t, i);
            string table = Last(nameParts);
            if (table.StartsWith("#")) temp = true;
            int open = next;
            if (open >= t.Count || t[open].Kind != Tk.LParen) throw new SqlError(102, $"Incorrect syntax near '{table}'.");
            int close = Translator.Match(t, open);
            var defs = SplitArgs(t, open + 1, close);
            var cols = new List<string>();
            var constraints = new List<string>();
            string identity = null; long seed = 1, incr = 1;
            var pkCols = new List<string>();
            // find a table-level primary key first
            foreach (var d in defs)
            {
                int k = 0;
                if (d[k].Is("CONSTRAINT")) k += 2;
                if (k < d.Count && d[k].Is("PRIMARY"))
                {
                    int o = d.FindIndex(k, x => x.Kind == Tk.LParen);
                    pkCols.AddRange(SplitArgs(d, o + 1, Translator.Match(d, o)).Select(a => a[0].Text));
                }
            }
            string rowidCol = null;
            foreach (var d in defs)
            {
                int k = 0;
                if (d.Count == 0) continue;
                if (d[0].Is("CONSTRAINT") || d[0].Is("PRIMARY") || d[0].Is("UNIQUE") || d[0].Is("FOREIGN") || d[0].Is("CHECK") || d[0].Is("INDEX"))
                {
                    if (d[0].Is("CONSTRAINT")) k = 2;
                    if (d[k].Is("PRIMARY") || d[k].Is("UNIQUE"))
                    {
                        int o = d.FindIndex(k, x => x.Kind == Tk.LParen);
                        var keyCols = SplitArgs(d, o + 1, Translator.Match(d, o)).Select(a => Quote(a[0].Text) + (a.Count > 1 && a[1].Is("DESC") ? " DESC" : "")).ToList();
                        if (d[k].Is("PRIMARY") && rowidCol != null && pkCols.Count == 1) continue;
                        constraints.Add((d[k].Is("PRIMARY") ? "PRIMARY KEY (" : "UNIQUE (") + string.Join(", ", keyCols) + ")");
                    }
                    continue;
                }
                string col = d[0].Text;
                k = 1;
                var sb = new StringBuilder();
                // computed column: name AS expr
                if (k < d.Count && d[k].Is("AS"))
                {
                    var tr = new Translator(this);
                    // PERSISTED is dropped and the column becomes a SQLite VIRTUAL generated
                    // column, so the value is computed on each read instead of being stored, as a
                    // persisted computed column is in SQL Server.
                    cols.Add(Quote(col) + " GENERATED ALWAYS AS (" + tr.Translate(d.GetRange(k + 1, d.Count - k - 1).Where(x => !x.Is("PERSISTED")).ToList()) + ") VIRTUAL");
                    continue;
                }
                // type
                string type = "";
                if (k < d.Count && d[k].Kind == Tk.Ident)
                {
                    type = d[k].Text.ToLowerInvariant(); k++;
                    if (k + 1 < d.Count && d[k].Kind == Tk.Dot) { type = d[k + 1].Text.ToLowerInvariant(); k += 2; }
                    if (k < d.Count && d[k].Kind == Tk.LParen)
                    {
                        int c = Translator.Match(d, k);
                        string args = string.Concat(d.GetRange(k + 1, c - k - 1).Select(x => x.Text)).ToLowerInvariant().Replace("max", "-1");
                        type += "(" + args + ")";
                        k = c + 1;
                    }
                }
                bool isIdentity = false, notNull = false, inlinePk = false, inlineUnique = false;
                string dflt = null, collate = null;
                while (k < d.Count)
                {
                    var x = d[k];
                    if (x.Is("IDENTITY"))
                    {
                        isIdentity = true; k++;
                        if (k < d.Count && d[k].Kind == Tk.LParen)
                        {
                            int c = Translator.Match(d, k);
                            var a = SplitArgs(d, k + 1, c);
                            if (a.Count == 2) { seed = long.Parse(a[0][0].Text); incr = long.Parse(a[1][0].Text); }
                            k = c + 1;
                        }
                        continue;
                    }
                    if (x.Is("NOT") && k + 1 < d.Count && d[k + 1].Is("NULL")) { notNull = true; k += 2; continue; }
                    if (x.Is("NOT") && k + 2 < d.Count && d[k + 1].Is("FOR")) { k += 3; continue; }
                    if (x.Is("NULL")) { k++; continue; }
                    if (x.Is("CONSTRAINT")) { k += 2; continue; }
                    if (x.Is("PRIMARY")) { inlinePk = true; k += 2; continue; }
                    if (x.Is("UNIQUE")) { inlineUnique = true; k++; continue; }
                    if (x.Is("CLUSTERED") || x.Is("NONCLUSTERED") || x.Is("ROWGUIDCOL") || x.Is("SPARSE") || x.Is("ASC") || x.Is("DESC")) { k++; continue; }
                    // Any collation without _CS or _BIN becomes SQLite NOCASE, which folds only
                    // ASCII letters, so accent sensitivity and culture rules of the SQL Server
                    // collation are lost.
                    if (x.Is("COLLATE")) { string cn = d[k + 1].Text.ToUpperInvariant(); collate = cn.Contains("_CS") || cn.Contains("_BIN") ? "BINARY" : "NOCASE"; k += 2; continue; }
                    if (x.Is("DEFAULT"))
                    {
                        k++;
                        int s = k;
                        if (k < d.Count && d[k].Kind == Tk.LParen) k = Translator.Match(d, k) + 1;
                        else { if (k < d.Count && (d[k].IsOp("-") || d[k].IsOp("+"))) k++; k++; if (k < d.Count && d[k].Kind == Tk.LParen) k = Translator.Match(d, k) + 1; }
                        var tr = new Translator(this);
                        dflt = "(" + tr.Translate(d.GetRange(s, k - s)) + ")";
                        continue;
                    }
                    // REFERENCES and CHECK clauses are skipped here, and table-level FOREIGN KEY
                    // and CHECK entries are skipped at the top of the loop, so unlike SQL Server
                    // these constraints are never enforced.
                    if (x.Is("REFERENCES"))
                    {
                        k++; while (k + 1 < d.Count && d[k + 1].Kind == Tk.Dot) k += 2; k++;
                        if (k < d.Count && d[k].Kind == Tk.LParen) k = Translator.Match(d, k) + 1;
                        while (k < d.Count && d[k].Is("ON")) { k += 2; if (k < d.Count && (d[k].Is("ACTION") || d[k].Is("NULL") || d[k].Is("DEFAULT"))) k++; }
                        continue;
                    }
                    if (x.Is("CHECK")) { k++; if (k < d.Count && d[k].Kind == Tk.LParen) k = Translator.Match(d, k) + 1; continue; }
                    if (x.Is("WITH") && k + 1 < d.Count && d[k + 1].Kind == Tk.LParen) { k = Translator.Match(d, k + 1) + 1; continue; }
                    if (x.Is("ON")) { k += 2; continue; }
                    k++;
                }
                string baseType = type.Contains('(') ? type.Substring(0, type.IndexOf('(')) : type;
                bool single = inlinePk || pkCols.Count == 1 && pkCols[0].Equals(col, StringComparison.OrdinalIgnoreCase);
                if (isIdentity)
                {
                    identity = col;
                    if (single && (baseType == "int" || baseType == "bigint" || baseType == "smallint" || baseType == "integer"))
                    {
                        rowidCol = col;
                        cols.Add(Quote(col) + " INTEGER PRIMARY KEY AUTOINCREMENT");
                        continue;
                    }
                    notNull = false;
                }
                sb.Append(Quote(col));
                if (type != "") sb.Append(' ').Append(type);
                if (inlinePk) sb.Append(" PRIMARY KEY");
                if (inlineUnique) sb.Append(" UNIQUE");
                if (notNull) sb.Append(" NOT NULL");
                if (dflt != null) sb.Append(" DEFAULT ").Append(dflt);
                if (collate == null && CharTypes.Contains(baseType)) collate = "NOCASE";
                if (collate != null) sb.Append(" COLLATE ").Append(collate);
                cols.Add(sb.ToString());
            }
            if (rowidCol != null) constraints.RemoveAll(c => c.StartsWith("PRIMARY KEY (" + Quote(rowidCol) + ")"));
            string name = temp ? "temp." + Quote(table) : Quote(table);
            var all = cols.Concat(constraints);
            using (var c = Command($"CREATE {(temp ? "TEMP " : "")}TABLE {Quote(table)} ({string.Join(", ", all)})"))
            {
                try { c.ExecuteNonQuery(); }
                catch (SqliteException e) when (e.Message.Contains("already exists"))
                {
                    throw new SqlError(2714, $"There is already an object named '{table}' in the database.");
                }
            }
            if (temp && !_scope.TempTables.Contains(table) && !table.StartsWith("@")) _scope.TempTables.Add(table);
            if (identity != null)
            {
                string schema = temp ? "temp." : "";
                Run($"CREATE TABLE IF NOT EXISTS {schema}__identity (tbl TEXT COLLATE NOCASE PRIMARY KEY, col TEXT, seed INTEGER, incr INTEGER)");
                using (var c = Command($"INSERT OR REPLACE INTO {schema}__identity VALUES (@t, @c, @s, @i)"))
                {
                    c.Parameters.AddWithValue("@t", table); c.Parameters.AddWithValue("@c", identity);
                    c.Parameters.AddWithValue("@s", seed); c.Parameters.AddWithValue("@i", incr);
                    c.ExecuteNonQuery();
                }
                if (rowidCol == null)
                {
                    string trg = Quote("__ident_" + table);
                    // When an identity column is not a single integer primary key, the trigger
                    // assigns MAX + incr. Example: with rows 1, 2 and 3, deleting 3 makes the next
                    // insert get 3 again, while SQL Server's identity counter gives 4.
                    Run($"CREATE TRIGGER {(temp ? "temp." : "")}{trg} AFTER INSERT ON {Quote(table)} WHEN NEW.{Quote(identity)} IS NULL BEGIN " +
                        $"UPDATE {Quote(table)} SET {Quote(identity)} = (SELECT IFNULL(MAX({Quote(identity)}) + {incr}, {seed}) FROM {Quote(table)}) WHERE rowid = NEW.rowid; END");
                }
                else if (seed != 1)
                {
                    Run("INSERT OR REPLACE INTO sqlite_sequence (name, seq) VALUES (" + Lit(table) + ", " + (seed - 1) + ")");
                }
            }
        }

        void CreateIndex(List<Token> t, int i, bool unique)
        {
            string idx = t[i].Text;
            int on = t.FindIndex(i, x => x.Is("ON"));
            var (tbl, next) = ObjectName(t, on + 1);
            int close = Translator.Match(t, next);
            var cols = SplitArgs(t, next + 1, close).Select(a => Quote(a[0].Text) + (a.Count > 1 && a[1].Is("DESC") ? " DESC" : ""));
            // Because the index is named table.index and created IF NOT EXISTS, repeating CREATE
            // INDEX with an existing name silently does nothing, whereas SQL Server raises an
            // error.
            Run($"CREATE {(unique ? "UNIQUE " : "")}INDEX IF NOT EXISTS {Quote(Last(tbl) + "." + idx)} ON {Quote(Last(tbl))} ({string.Join(", ", cols)})");
        }

        void CreateView(List<Token> t, int i)
        {
            var (name, next) = ObjectName(t, i);
            int asAt = t.FindIndex(next, x => x.Is("AS"));
            var body = t.GetRange(asAt + 1, t.Count - asAt - 1);
            while (body.Count > 0 && body[body.Count - 1].Kind == Tk.Semi) body.RemoveAt(body.Count - 1);
            var shape = ShapeSelect(body);
            var tr = new Translator(this);
            string sql = tr.Translate(shape.Tokens);
            // An existing view is dropped first, so CREATE VIEW replaces it instead of failing
            // with error 2714 as in SQL Server.
            Run($"DROP VIEW IF EXISTS {Quote(Last(name))}");
            Run($"CREATE VIEW {Quote(Last(name))} AS {sql}");
        }

        void CreateProcedure(List<Token> t, int i, bool alter)
        {
            var (name, next) = ObjectName(t, i);
            string n = Last(name);
            // keep the T-SQL source; the body runs statement by statement when called
            var src = new List<Token> { Token.Id("CREATE"), Token.Id("PROCEDURE") };
            src.AddRange(t.GetRange(i, t.Count - i));
            string text = string.Join(" ", src.Select(x => x.Kind == Tk.String ? (x.Unicode ? "N" : "") + "'" + x.Text.Replace("'", "''") + "'" :
                x.Kind == Tk.Ident && x.Quoted ? "[" + x.Text.Replace("]", "]]") + "]" : x.Kind == Tk.Hex ? "0x" + x.Text : x.Text));
            Run("CREATE TABLE IF NOT EXISTS __procs (name TEXT COLLATE NOCASE PRIMARY KEY, source TEXT)");
            var exists = Query("SELECT 1 FROM __procs WHERE name = @n", null, null, false, ("@n", n)).rows.Count > 0;
            if (exists && !alter) throw new SqlError(2714, $"There is already an object named '{n}' in the database.");
            using var c = Command("INSERT OR REPLACE INTO __procs (name, source) VALUES (@n, @s)");
            c.Parameters.AddWithValue("@n", n); c.Parameters.AddWithValue("@s", text);
            c.ExecuteNonQuery();
        }

        void ExecAlter(List<Token> t, IResultSink sink)
        {
            string what = t[1].Upper;
            if (what == "PROCEDURE" || what == "PROC") { CreateProcedure(t, 2, true); Done(sink, null); return; }
            if (what == "VIEW") { CreateView(t, 2); Done(sink, null); return; }
            if (what == "DATABASE")
            {
                string db = t[2].Text;
                bool single = t.Any(x => x.Is("SINGLE_USER"));
                // Only SINGLE_USER with ROLLBACK is passed on, to Server.KillOthers. Other ALTER
                // DATABASE options, and ALTER of anything but TABLE, VIEW or PROCEDURE, succeed
                // without effect.
                if (single && t.Any(x => x.Is("ROLLBACK")))
                    Server.KillOthers(db, this);
                Done(sink, null); return;
            }
            if (what != "TABLE") { Done(sink, null); return; }
            var (name, k) = ObjectName(t, 2);
            string table = Last(name);
            if (k < t.Count && (t[k].Is("WITH") || t[k].Is("NOCHECK") || t[k].Is("CHECK"))) { Done(sink, null); return; }
            if (k < t.Count && t[k].Is("ADD"))
            {
                var defs = SplitArgs(t, k + 1, t.Count);
                foreach (var d in defs)
                {
                    // Constraints and defaults added by ALTER TABLE ADD are skipped, and ALTER
                    // COLUMN reaches the final Done without changing the table; SQL Server applies
                    // both.
                    if (d.Count == 0 || d[0].Is("CONSTRAINT") || d[0].Is("PRIMARY") || d[0].Is("FOREIGN") || d[0].Is("UNIQUE") || d[0].Is("CHECK") || d[0].Is("DEFAULT")) continue;
                    // reuse the column translation of CREATE TABLE through a scratch table
                    var scratch = new List<Token> { Token.Id("CREATE"), Token.Id("TABLE"), Token.Id("__scratch_" + Spid), new Token(Tk.LParen, "(") };
                    scratch.AddRange(d.Where(x => !x.Is("IDENTITY")));
                    scratch.Add(new Token(Tk.RParen, ")"));
                    Run("DROP TABLE IF EXISTS temp.\"__scratch_" + Spid + "\"");
                    CreateTable(scratch, 2, true);
                    var sqlRow = Query("SELECT sql FROM temp.sqlite_master WHERE name = @n", null, null, false, ("@n", "__scratch_" + Spid)).rows;
                    Run("DROP TABLE IF EXISTS temp.\"__scratch_" + Spid + "\"");
                    string sql = (string)sqlRow[0][0];
                    string colDef = sql.Substring(sql.IndexOf('(') + 1);
                    colDef = colDef.Substring(0, colDef.LastIndexOf(')'));
                    // An added NOT NULL column with no default becomes nullable here. SQL Server
                    // keeps it NOT NULL, accepting it on an empty table and failing on a table
                    // with rows.
                    if (colDef.Contains(" NOT NULL") && !colDef.Contains(" DEFAULT ")) colDef = colDef.Replace(" NOT NULL", "");
                    try { Run($"ALTER TABLE {Quote(table)} ADD COLUMN {colDef}"); }
                    catch (SqliteException e) when (e.Message.Contains("duplicate column"))
                    {
                        throw new SqlError(2705, $"Column names in each table must be unique. Column name '{d[0].Text}' in table '{table}' is specified more than once.");
                    }
                }
                Done(sink, null); return;
            }
            if (k + 1 < t.Count && t[k].Is("DROP") && t[k + 1].Is("COLUMN"))
            {
                foreach (var a in SplitArgs(t, k + 2, t.Count)) Run($"ALTER TABLE {Quote(table)} DROP COLUMN {Quote(a[a.Count - 1].Text)}");
            }
            Done(sink, null);
        }

        void ExecDrop(List<Token> t, IResultSink sink)
        {
            string what = t[1].Upper;
            int i = 2;
            bool ifExists = false;
            if (t.Count > 3 && t[2].Is("IF") && t[3].Is("EXISTS")) { ifExists = true; i = 4; }
            foreach (var a in SplitArgs(t, i, t.Count))
            {
                string name = a[a.Count - 1].Text;
                switch (what)
                {
                    case "TABLE":
                        {
                            bool temp = name.StartsWith("#");
                            string q = (temp ? "temp." : "") + Quote(name);
                            bool has = Query($"SELECT 1 FROM {(temp ? "temp." : "")}sqlite_master WHERE type='table' AND name = @n COLLATE NOCASE", null, null, false, ("@n", name)).rows.Count > 0;
                            if (!has) { if (ifExists) continue; throw new SqlError(3701, $"Cannot drop the table '{name}', because it does not exist or you do not have permission."); }
                            Run("DROP TABLE " + q);
                            try { Run($"DELETE FROM {(temp ? "temp." : "")}__identity WHERE tbl = {Lit(name)}"); } catch (SqliteException) { }
                            break;
                        }
                    case "VIEW": Run("DROP VIEW " + (ifExists ? "IF EXISTS " : "") + Quote(name)); break;
                    case "PROCEDURE": case "PROC":
                        {
                            Run("CREATE TABLE IF NOT EXISTS __procs (name TEXT COLLATE NOCASE PRIMARY KEY, source TEXT)");
                            using var c = Command("DELETE FROM __procs WHERE name = @n");
                            c.Parameters.AddWithValue("@n", name);
                            if (c.ExecuteNonQuery() == 0 && !ifExists) throw new SqlError(3701, $"Cannot drop the procedure '{name}', because it does not exist or you do not have permission.");
                            break;
                        }
                    case "INDEX":
                        {
                            string idx = a.Count >= 3 ? a[a.Count - 3].Text + "." + name : name;
                            int on = a.FindIndex(x => x.Is("ON"));
                            if (on > 0) idx = a[a.Count - 1].Text + "." + a[on - 1].Text;
                            // DROP INDEX always uses IF EXISTS, so dropping a missing index is no
                            // error here, unlike in SQL Server. DROP of any kind not listed in
                            // this switch also succeeds without effect.
                            Run("DROP INDEX IF EXISTS " + Quote(idx));
                            break;
                        }
                    case "DATABASE":
                        Server.Detach(name, this, true);
                        break;
                }
            }
            Done(sink, null);
        }

        // ---------------- databases

        string FileNameOption(List<Token> t, int from, int to)
        {
            for (int i = from; i < to - 2; i++)
                if (t[i].Is("FILENAME") && t[i + 1].IsOp("="))
                {
                    if (t[i + 2].Kind == Tk.String) return t[i + 2].Text;
                    // FILENAME = @parameter (the attach helpers pass the file as a parameter).
                    if (t[i + 2].Kind == Tk.Var && _scope.Vars.TryGetValue(t[i + 2].Text, out var v)) return Convert.ToString(v.Value);
                }
            return null;
        }

        void CreateDatabase(List<Token> t, int i)
        {
            string db = t[i].Text;
            bool attach = t.Any(x => x.Is("ATTACH") || x.Is("ATTACH_REBUILD_LOG"));
            int logOn = t.FindIndex(x => x.Is("LOG"));
            string file = FileNameOption(t, i, logOn < 0 ? t.Count : logOn);
            if (attach) Server.Attach(db, file);
            else Server.Create(db, file);
        }

        bool Builtin(string name, List<(string name, object value, bool output)> args, IResultSink sink)
        {
            object Arg(int idx, string pname)
            {
                foreach (var a in args.Select((a, k) => (a, k)))
                    if (a.a.name != null ? a.a.name.Equals(pname, StringComparison.OrdinalIgnoreCase) : a.k == idx) return a.a.value is DBNull ? null : a.a.value;
                return null;
            }
            switch (name.ToLowerInvariant())
            {
                case "sp_attach_db":
                    Server.Attach(Convert.ToString(Arg(0, "@dbname")), Convert.ToString(Arg(1, "@filename1")));
                    sink.ReturnStatus(0);
                    return true;
                case "sp_detach_db":
                    Server.Detach(Convert.ToString(Arg(0, "@dbname")), this, false);
                    return true;
                case "sp_executesql":
                    {
                        var ps = args.Select(a => new RpcParam { Name = a.name, Value = a.value is DBNull ? null : a.value, Output = a.output }).ToList();
                        ExecuteRpc("sp_executesql", ps, sink);
                        return true;
                    }
                // These system procedures succeed here without doing anything.
                case "sp_addrolemember": case "sp_droprolemember": case "sp_addlogin": case "sp_adduser": case "sp_grantdbaccess":
                case "sp_dboption": case "sp_configure": case "sp_changedbowner": case "sp_defaultdb": case "sp_password": case "sp_dropuser":
                case "sp_addsrvrolemember": case "sp_updatestats": case "sp_recompile": case "sp_refreshview":
                    return true;
                case "sp_dbcmptlevel": return true;
                case "sp_rename":
                    {
                        string from = Convert.ToString(Arg(0, "@objname")), to = Convert.ToString(Arg(1, "@newname"));
                        // @objtype is never read: a dotted name is always handled as table.column
                        // and any other name as a table, so renaming an index this way does not
                        // behave as in SQL Server.
                        if (from.Contains('.'))
                        {
                            var p = from.Split('.');
                            Run($"ALTER TABLE {Quote(p[p.Length - 2])} RENAME COLUMN {Quote(p[p.Length - 1])} TO {Quote(to)}");
                        }
                        else Run($"ALTER TABLE {Quote(from)} RENAME TO {Quote(to)}");
                        return true;
                    }
                case "sp_who": case "sp_who2":
                    {
                        // Only spid, loginame and dbname are returned, fewer columns than SQL
                        // Server's sp_who reports.
                        var cols = new List<Column> { new Column("spid", SqlType.SmallInt), new Column("loginame", SqlType.NVarChar, 128), new Column("dbname", SqlType.NVarChar, 128) };
                        var rows = Server.Sessions().Select(s => new object[] { (long)s.Spid, s.User, s.CurrentDatabase }).ToList();
                        sink.ResultSet(cols, rows); Done(sink, rows.Count);
                        return true;
                    }
            }
            return false;
        }

        void ExecBackup(List<Token> t, IResultSink sink)
        {
            // BACKUP DATABASE name TO DISK = 'file' [WITH ...]
            if (!t[1].Is("DATABASE")) { Done(sink, null); return; }
            string db = t[2].Text;
            int disk = t.FindIndex(x => x.Is("DISK"));
            string file = Convert.ToString(Scalar(new List<Token> { t[disk + 2] }));
            string path = Server.PathOf(db) ?? throw new SqlError(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.");
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
            if (File.Exists(file)) File.Delete(file);
            using (var c = Server.OpenConnection(path, null))
            using (var cmd = c.CreateCommand())
            {
                // The backup is a SQLite copy made by VACUUM INTO, not a SQL Server backup set,
                // and no WITH option is read. BACKUP of anything but DATABASE does nothing.
                cmd.CommandText = "VACUUM INTO " + Lit(file);
                cmd.ExecuteNonQuery();
            }
            sink.Info($"BACKUP DATABASE successfully processed.");
            Done(sink, null);
        }

        void ExecRestore(List<Token> t, IResultSink sink)
        {
            // RESTORE DATABASE name FROM DISK = 'file' [WITH REPLACE, MOVE 'x' TO 'path', ...]
            if (!t[1].Is("DATABASE")) throw new SqlError(50000, "Only RESTORE DATABASE is supported by the SQL Server stand-in.");
            string db = t[2].Text;
            int disk = t.FindIndex(x => x.Is("DISK"));
            string file = Convert.ToString(Scalar(new List<Token> { t[disk + 2] }));
            if (!File.Exists(file)) throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).");
            string target = Server.PathOf(db);
            int move = t.FindIndex(x => x.Is("MOVE"));
            // Only the path from the first MOVE is used, whereas SQL Server relocates each logical
            // file named by its own MOVE.
            if (move >= 0 && move + 3 < t.Count) target = t[move + 3].Text;
            if (target == null) target = Path.Combine(Server.DataDirectory, db + ".mdf");
            bool existed = Server.PathOf(db) != null;
            if (existed) Server.Detach(db, this, false);
            File.Copy(file, target, true);
            Server.Attach(db, target);
            Done(sink, null);
        }

        // ---------------- catalog views

        public string VirtualTable(string name)
        {
            string key = name.ToLowerInvariant();
            switch (key)
            {
                case "sys.databases": case "sysdatabases": case "sys.sysdatabases": case "sys.master_files":
                case "sys.tables": case "sys.objects": case "sys.columns": case "sys.procedures": case "sys.views": case "sysobjects": case "sys.sysobjects":
                case "sys.database_principals": case "sys.syslogins": case "sys.database_permissions": case "sys.database_role_members": case "sys.server_principals":
                case "information_schema.columns": case "information_schema.tables": case "information_schema.table_constraints":
                case "information_schema.key_column_usage": case "information_schema.routines": case "information_schema.views":
                    _virtualUsed.Add(key);
                    return "__v_" + key.Replace(".", "_");
            }
            return null;
        }

        void EnsureVirtual()
        {
            if (_virtualUsed.Count == 0) return;
            foreach (var key in _virtualUsed.ToList()) Materialize(key);
            _virtualUsed.Clear();
        }

        void Materialize(string key)
        {
            string tn = Quote("__v_" + key.Replace(".", "_"));
            List<string> cols; IEnumerable<object[]> rows;
            var tables = Query("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\\_\\_%' ESCAPE '\\' ORDER BY name").rows
                .Select(r => ((string)r[0], (string)r[1])).ToList();
            long ObjId(string n) => Server.ObjectId(CurrentDatabase, n);
            switch (key)
            {
                case "sys.databases":
                    cols = new List<string> { "name sysname", "database_id int", "create_date datetime", "compatibility_level tinyint", "state_desc nvarchar(60)", "state tinyint", "user_access_desc nvarchar(60)", "physical_database_name sysname" };
                    // Compatibility level is fixed at 110, and every database shows as ONLINE and
                    // MULTI_USER even after SET SINGLE_USER, where SQL Server reports the current
                    // values.
                    rows = Server.Databases().Select(d => new object[] { d.name, d.id, DateText(d.created), 110L, "ONLINE", 0L, "MULTI_USER", d.name });
                    break;
                case "sysdatabases": case "sys.sysdatabases":
                    cols = new List<string> { "name sysname", "dbid smallint", "filename nvarchar(260)", "crdate datetime", "cmptlevel tinyint", "status int" };
                    rows = Server.Databases().Select(d => new object[] { d.name, d.id, d.path, DateText(d.created), 110L, 0L });
                    break;
                case "sys.master_files":
                    // Each database is one file here (its SQLite file), listed as its data file (type 0, ROWS); size in 8 KB pages.
                    cols = new List<string> { "database_id int", "file_id int", "type tinyint", "type_desc nvarchar(60)", "name sysname", "physical_name nvarchar(260)", "state tinyint", "state_desc nvarchar(60)", "size int" };
                    // SQL Server also lists a LOG file for each database; here each database has
                    // only its ROWS file.
                    rows = Server.Databases().Select(d => new object[] { d.id, 1L, 0L, "ROWS", d.name, d.path, 0L, "ONLINE", File.Exists(d.path) ? (new FileInfo(d.path).Length + 8191) / 8192 : 0L });
                    break;
                case "sys.tables": case "sys.objects": case "sysobjects": case "sys.sysobjects": case "sys.views": case "sys.procedures":
                    {
                        cols = new List<string> { "name sysname", "object_id int", "id int", "type char(2)", "xtype char(2)", "type_desc nvarchar(60)", "schema_id int", "uid smallint", "create_date datetime", "modify_date datetime" };
                        var list = new List<object[]>();
                        // Create and modify dates are the time of the query, not the time the
                        // object was made.
                        string now = DateText(DateTime.Now);
                        foreach (var (n, ty) in tables)
                        {
                            string code = ty == "view" ? "V " : "U ";
                            if (key == "sys.tables" && ty != "table" || key == "sys.views" && ty != "view" || key == "sys.procedures") continue;
                            list.Add(new object[] { n, ObjId(n), ObjId(n), code, code, ty == "view" ? "VIEW" : "USER_TABLE", 1L, 1L, now, now });
                        }
                        if (key != "sys.tables" && key != "sys.views")
                            foreach (var p in Procedures())
                                list.Add(new object[] { p, ObjId(p), ObjId(p), "P ", "P ", "SQL_STORED_PROCEDURE", 1L, 1L, now, now });
                        rows = list;
                        break;
                    }
                case "sys.columns":
                    {
                        cols = new List<string> { "object_id int", "name sysname", "column_id int", "is_nullable bit", "is_identity bit", "max_length smallint", "system_type_id tinyint" };
                        var list = new List<object[]>();
                        foreach (var (n, _) in tables)
                        {
                            int k = 0;
                            foreach (var c in TableInfo(n))
                                list.Add(new object[] { ObjId(n), c.name, (long)++k, c.notnull ? 0L : 1L, c.identity ? 1L : 0L, (long)MaxLength(c.type), 0L });
                        }
                        rows = list;
                        break;
                    }
                case "information_schema.tables":
                    cols = new List<string> { "TABLE_CATALOG sysname", "TABLE_SCHEMA sysname", "TABLE_NAME sysname", "TABLE_TYPE varchar(10)" };
                    rows = tables.Select(x => new object[] { CurrentDatabase, "dbo", x.Item1, x.Item2 == "view" ? "VIEW" : "BASE TABLE" });
                    break;
                case "information_schema.views":
                    cols = new List<string> { "TABLE_CATALOG sysname", "TABLE_SCHEMA sysname", "TABLE_NAME sysname" };
                    rows = tables.Where(x => x.Item2 == "view").Select(x => new object[] { CurrentDatabase, "dbo", x.Item1 });
                    break;
                case "information_schema.routines":
                    cols = new List<string> { "ROUTINE_CATALOG sysname", "ROUTINE_SCHEMA sysname", "ROUTINE_NAME sysname", "ROUTINE_TYPE nvarchar(20)", "SPECIFIC_NAME sysname" };
                    rows = Procedures().Select(p => new object[] { CurrentDatabase, "dbo", p, "PROCEDURE", p });
                    break;
                case "information_schema.columns":
                    {
                        cols = new List<string> { "TABLE_CATALOG sysname", "TABLE_SCHEMA sysname", "TABLE_NAME sysname", "COLUMN_NAME sysname", "ORDINAL_POSITION int",
                            "COLUMN_DEFAULT nvarchar(4000)", "IS_NULLABLE varchar(3)", "DATA_TYPE nvarchar(128)", "CHARACTER_MAXIMUM_LENGTH int", "NUMERIC_PRECISION tinyint", "NUMERIC_SCALE int" };
                        var list = new List<object[]>();
                        foreach (var (n, _) in tables)
                        {
                            int k = 0;
                            foreach (var c in TableInfo(n))
                            {
                                string ty = c.type.ToLowerInvariant();
                                string bt = c.identity && ty == "integer" ? "int" : ty.Contains('(') ? ty.Substring(0, ty.IndexOf('(')) : ty;
                                var col = ColumnForType(ty, c.name);
                                object maxLen = col.Type == SqlType.NVarChar || col.Type == SqlType.VarBinary ? (object)(long)col.Length : DBNull.Value;
                                object prec = col.Type == SqlType.Decimal ? (object)(long)col.Precision : col.Type == SqlType.Int ? 10L : DBNull.Value;
                                object scale = col.Type == SqlType.Decimal ? (object)(long)col.Scale : col.Type == SqlType.Int ? 0L : DBNull.Value;
                                list.Add(new object[] { CurrentDatabase, "dbo", n, c.name, (long)++k, c.dflt == null ? DBNull.Value : (object)c.dflt, c.notnull || c.pk ? "NO" : "YES", bt, maxLen, prec, scale });
                            }
                        }
                        rows = list;
                        break;
                    }
                case "information_schema.table_constraints":
                    cols = new List<string> { "CONSTRAINT_CATALOG sysname", "CONSTRAINT_SCHEMA sysname", "CONSTRAINT_NAME sysname", "TABLE_CATALOG sysname", "TABLE_SCHEMA sysname", "TABLE_NAME sysname", "CONSTRAINT_TYPE varchar(11)" };
                    // Only primary keys are listed, each named PK_ followed by the table name.
                    // Unique and foreign key constraints are absent, and declared constraint names
                    // are not kept.
                    rows = tables.Where(x => x.Item2 == "table" && TableInfo(x.Item1).Any(c => c.pk)).Select(x => new object[] { CurrentDatabase, "dbo", "PK_" + x.Item1, CurrentDatabase, "dbo", x.Item1, "PRIMARY KEY" });
                    break;
                case "information_schema.key_column_usage":
                    {
                        cols = new List<string> { "CONSTRAINT_CATALOG sysname", "CONSTRAINT_SCHEMA sysname", "CONSTRAINT_NAME sysname", "TABLE_CATALOG sysname", "TABLE_SCHEMA sysname", "TABLE_NAME sysname", "COLUMN_NAME sysname", "ORDINAL_POSITION int" };
                        var list = new List<object[]>();
                        foreach (var (n, ty) in tables)
                        {
                            if (ty != "table") continue;
                            foreach (var r in Query($"SELECT name, pk FROM pragma_table_info({Lit(n)}) WHERE pk > 0 ORDER BY pk").rows)
                                list.Add(new object[] { CurrentDatabase, "dbo", "PK_" + n, CurrentDatabase, "dbo", n, r[0], r[1] });
                        }
                        rows = list;
                        break;
                    }
                case "sys.database_principals": case "sys.server_principals":
                    cols = new List<string> { "name sysname", "principal_id int", "type char(1)", "type_desc nvarchar(60)", "sid varbinary(85)", "default_schema_name sysname" };
                    // The principal rows are fixed regardless of any CREATE USER or sp_adduser,
                    // which have no effect here.
                    rows = new[]
                    {
                        new object[] { "dbo", 1L, "S", "SQL_USER", Encoding.Unicode.GetBytes(User), "dbo" },
                        new object[] { "db_owner", 16384L, "R", "DATABASE_ROLE", DBNull.Value, DBNull.Value },
                    };
                    break;
                case "sys.syslogins":
                    cols = new List<string> { "name sysname", "loginname sysname", "sid varbinary(85)", "dbname sysname", "denylogin int", "hasaccess int", "sysadmin int", "dbcreator int" };
                    rows = new[] { new object[] { User, User, Encoding.Unicode.GetBytes(User), CurrentDatabase, 0L, 1L, 1L, 1L } };
                    break;
                case "sys.database_role_members":
                    cols = new List<string> { "role_principal_id int", "member_principal_id int" };
                    rows = new[] { new object[] { 16384L, 1L } };
                    break;
                case "sys.database_permissions":
                    cols = new List<string> { "class int", "class_desc nvarchar(60)", "grantee_principal_id int", "permission_name nvarchar(128)", "state_desc nvarchar(60)", "major_id int" };
                    rows = new[] { new object[] { 0L, "DATABASE", 1L, "CONNECT", "GRANT", 0L } };
                    break;
                default: return;
            }
            Run($"CREATE TEMP TABLE IF NOT EXISTS {tn} ({string.Join(", ", cols)})");
            Run($"DELETE FROM temp.{tn}");
            var names = cols.Select(c => c.Split(' ')[0]).ToList();
            using var cmd = Command($"INSERT INTO temp.{tn} VALUES ({string.Join(",", names.Select((_, k) => "@p" + k))})");
            foreach (var row in rows)
            {
                cmd.Parameters.Clear();
                for (int k = 0; k < names.Count; k++) cmd.Parameters.AddWithValue("@p" + k, ToStorage(row[k]) ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        static int MaxLength(string type)
        {
            var c = ColumnForType(type, "");
            switch (c.Type)
            {
                case SqlType.NVarChar: return c.Length < 0 ? -1 : c.Length * 2;
                case SqlType.VarBinary: return c.Length;
                case SqlType.BigInt: case SqlType.Float: case SqlType.DateTime: case SqlType.Money: return 8;
                case SqlType.Guid: return 16;
                case SqlType.Int: case SqlType.Real: return 4;
                case SqlType.SmallInt: return 2;
                default: return 1;
            }
        }

        public List<string> Procedures()
        {
            try { return Query("SELECT name FROM __procs ORDER BY name").rows.Select(r => (string)r[0]).ToList(); }
            catch (SqliteException) { return new List<string>(); }
        }

        /// <summary>Whether an object (table, view, procedure, PK_ constraint) exists in the current database.</summary>
        public bool ObjectExists(string name, out string type)
        {
            type = null;
            if (name.StartsWith("tempdb..", StringComparison.OrdinalIgnoreCase) || name.StartsWith("#"))
            {
                string n = name.StartsWith("#") ? name : name.Substring(8);
                if (Query("SELECT 1 FROM temp.sqlite_master WHERE type='table' AND name = @n COLLATE NOCASE", null, null, false, ("@n", n)).rows.Count > 0) { type = "U"; return true; }
                return false;
            }
            var parts = name.Split('.');
            string obj = parts[parts.Length - 1].Trim('[', ']');
            var r = Query("SELECT type FROM sqlite_master WHERE name = @n COLLATE NOCASE AND type IN ('table','view')", null, null, false, ("@n", obj)).rows;
            if (r.Count > 0) { type = (string)r[0][0] == "view" ? "V" : "U"; return true; }
            if (Procedures().Any(p => p.Equals(obj, StringComparison.OrdinalIgnoreCase))) { type = "P"; return true; }
            // Constraint names are not stored, so any PK_ name whose remainder is a table with a
            // primary key counts as an existing constraint.
            if (obj.StartsWith("PK_", StringComparison.OrdinalIgnoreCase))
            {
                string tbl = obj.Substring(3);
                var pk = Query($"SELECT 1 FROM pragma_table_info({Lit(tbl)}) WHERE pk > 0").rows;
                if (pk.Count > 0) { type = "PK"; return true; }
            }
            return false;
        }

        // values the functions of Functions.cs read
        public object IdentityValue => _identity;
        public string LastErrorMessage => _lastError;
        public int LastErrorNumber => _lastErrorNumber;
        public object IdentCurrent(string table)
        {
            if (Server.LastIdentity.TryGetValue(CurrentDatabase + "." + table, out var v)) return v;
            var col = IdentityColumn(table);
            if (col == null) return DBNull.Value;
            // When no value was recorded, the column's maximum is returned, or null for an empty
            // table. SQL Server's IDENT_CURRENT returns the seed for a table that has never had a
            // row inserted.
            var r = Query($"SELECT MAX({Quote(col)}) FROM {Quote(table)}").rows;
            return r.Count > 0 ? r[0][0] ?? DBNull.Value : DBNull.Value;
        }
    }
}
