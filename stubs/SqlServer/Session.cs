// Stand-in for Microsoft SQL Server: one login's session. Runs T-SQL batches, RPC calls and stored
// procedures statement by statement over the SQLite file of the current database: variables, control
// flow, temp tables, transactions, identity values, DDL and the database-level commands.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public interface IResultSink
    {
        void ResultSet(IList<Column> cols, List<object[]> rows);
        void Done(bool inProc, long? rowCount, bool select = false);
        void Error(int number, int cls, string message);
        void Info(string message);
        void ReturnStatus(int value);
        void ReturnValue(int ordinal, string name, Column type, object value);
    }

    /// <summary>Collects results (INSERT ... EXEC, the --build-db tool).</summary>
    public sealed class ResultCollector : IResultSink
    {
        public readonly List<(IList<Column> cols, List<object[]> rows)> Sets = new List<(IList<Column>, List<object[]>)>();
        public readonly List<string> Errors = new List<string>();
        public void ResultSet(IList<Column> cols, List<object[]> rows) => Sets.Add((cols, rows));
        public void Done(bool inProc, long? rowCount, bool select = false) { }
        public void Error(int number, int cls, string message) => Errors.Add($"Msg {number}: {message}");
        public void Info(string message) { }
        public void ReturnStatus(int value) { }
        public void ReturnValue(int ordinal, string name, Column type, object value) { }
    }

    public sealed class RpcParam { public string Name; public bool Output; public object Value; public string TypeName; }

    sealed class Variable { public string Type; public object Value; }

    sealed class Scope
    {
        public readonly Dictionary<string, Variable> Vars = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
        public readonly List<string> TempTables = new List<string>();
        public bool InProc;
        public int? ReturnValue;
    }

    sealed class ReturnSignal : Exception { }
    sealed class BreakSignal : Exception { }
    sealed class ContinueSignal : Exception { }

    public sealed partial class Session : IDisposable
    {
        public readonly Server Server;
        public readonly string User;
        readonly string _loginDatabase;
        public string CurrentDatabase { get; private set; }
        SqliteConnection _conn;
        public int TranCount { get; private set; }
        public bool LastTranEndWasCommit { get; private set; }
        object _identity = DBNull.Value;
        long _rowCount;
        bool _noCount, _browse, _fmtOnly;
        string _lastError = ""; int _lastErrorNumber;
        readonly Dictionary<string, string> _attached = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        readonly HashSet<string> _virtualUsed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        Scope _scope = new Scope();
        public readonly int Spid;
        public volatile bool Killed;
        public Action OnKill;

        public Session(Server server, string user, string database)
        {
            Server = server; User = user;
            Spid = server.Register(this);
            Open(server.CanonicalName(database));
            _loginDatabase = CurrentDatabase;
        }

        void Open(string database)
        {
            string path = Server.PathOf(database) ?? throw new SqlError(911, $"Database '{database}' does not exist. Make sure that the name is entered correctly.");
            _conn?.Dispose();
            _attached.Clear();
            _conn = Server.OpenConnection(path, this);
            CurrentDatabase = database;
        }

        public void Dispose()
        {
            try { if (TranCount > 0) Run("ROLLBACK"); } catch { }
            _conn?.Dispose();
            Server.Unregister(this);
        }

        /// <summary>Connection reset (a pooled connection taken again): back to the login state.</summary>
        public void Reset()
        {
            try { if (TranCount > 0) Run("ROLLBACK"); } catch { }
            TranCount = 0;
            _scope = new Scope();
            _noCount = _browse = _fmtOnly = false;
            if (!string.Equals(CurrentDatabase, _loginDatabase, StringComparison.OrdinalIgnoreCase) && Server.PathOf(_loginDatabase) != null) Open(_loginDatabase);
            else
            {
                foreach (var t in Query("SELECT name FROM temp.sqlite_master WHERE type='table'").rows)
                    Run("DROP TABLE temp.\"" + ((string)t[0]).Replace("\"", "\"\"") + "\"");
            }
        }

        // ================= entry points

        /// <summary>Splits a script into batches at lines that hold only GO.</summary>
        public static List<string> SplitGo(string script)
        {
            var r = new List<string>(); var cur = new StringBuilder();
            foreach (var line in script.Replace("\r\n", "\n").Split('\n'))
            {
                // Only a line holding nothing but GO splits batches. A line such as "GO 3" is kept
                // as statement text instead of repeating the batch, as SQL Server's client tools
                // do.
                if (line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase)) { if (cur.ToString().Trim().Length > 0) r.Add(cur.ToString()); cur.Clear(); continue; }
                cur.Append(line).Append('\n');
            }
            if (cur.ToString().Trim().Length > 0) r.Add(cur.ToString());
            return r;
        }

        public void ExecuteBatch(string sql, Dictionary<string, object> parameters, IResultSink sink)
        {
            sink ??= new ResultCollector();
            var saved = _scope;
            if (parameters != null)
            {
                _scope = new Scope();
                foreach (var p in parameters) _scope.Vars[p.Key] = new Variable { Value = p.Value };
            }
            try
            {
                // The first error ends the whole batch here, and an open transaction stays open.
                // On SQL Server, many statement-level errors, such as a constraint violation, end
                // only that statement, and the batch goes on unless XACT_ABORT is on.
                foreach (var st in Parser.Parse(sql)) Exec(st, sink);
            }
            catch (ReturnSignal) { }
            catch (SqlError e) { Report(e, sink); }
            catch (SqliteException e) { Report(MapError(e), sink); }
            catch (Exception e) when (!(e is BreakSignal || e is ContinueSignal)) { Report(Unexpected(e), sink); }
            catch (Exception) { }
            finally { if (parameters != null) _scope = saved; }
        }

        void Report(SqlError e, IResultSink sink)
        {
            _lastError = e.Message; _lastErrorNumber = e.Number;
            sink.Error(e.Number, e.Class, e.Message);
        }

        public void ExecuteRpc(string name, List<RpcParam> ps, IResultSink sink)
        {
            try
            {
                string n = name.Trim();
                if (n.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                {
                    var stmt = Convert.ToString(ps[0].Value);
                    var scope = new Scope();
                    var decl = ps.Count > 1 ? Convert.ToString(ps[1].Value) : "";
                    var types = ParseParamDecl(decl);
                    for (int i = 2; i < ps.Count; i++)
                    {
                        string pn = string.IsNullOrEmpty(ps[i].Name) ? (i - 2 < types.Count ? types[i - 2].name : "@p" + i) : ps[i].Name;
                        var declared = types.FirstOrDefault(x => x.name.Equals(pn, StringComparison.OrdinalIgnoreCase));
                        scope.Vars[pn] = new Variable { Type = declared.type ?? ps[i].TypeName, Value = ToStorage(ps[i].Value) };
                    }
                    var saved = _scope; _scope = scope;
                    // SET options changed inside sp_executesql (the client's FMTONLY / NO_BROWSETABLE for key information)
                    // last until it returns, as on SQL Server.
                    var options = (_noCount, _browse, _fmtOnly);
                    try
                    {
                        foreach (var st in Parser.Parse(stmt)) Exec(st, sink);
                    }
                    catch (ReturnSignal) { }
                    finally { _scope = saved; DropScopeTemps(scope); (_noCount, _browse, _fmtOnly) = options; }
                    for (int i = 2; i < ps.Count; i++)
                        if (ps[i].Output) sink.ReturnValue(i, ps[i].Name, ColumnForType(scope.Vars[ps[i].Name].Type, "x"), FromStorage(scope.Vars[ps[i].Name]));
                    return;
                }
                var args = ps.Select(p => (p.Name, ToStorage(p.Value), p.Output)).ToList();
                var outScope = CallProcedure(n, args, sink, out int ret);
                sink.ReturnStatus(ret);
                for (int i = 0; i < ps.Count; i++)
                    if (ps[i].Output && outScope != null && outScope.Vars.TryGetValue(ps[i].Name, out var v))
                        sink.ReturnValue(i, ps[i].Name, ColumnForType(v.Type, "x"), FromStorage(v));
            }
            catch (SqlError e) { Report(e, sink); }
            catch (SqliteException e) { Report(MapError(e), sink); }
            catch (ReturnSignal) { }
            catch (Exception e) { Report(Unexpected(e), sink); }
        }

        /// <summary>A statement the stand-in could not take apart: reported as SQL Server reports bad syntax.</summary>
        static SqlError Unexpected(Exception e) =>
            e is NotSupportedException ? new SqlError(50000, e.Message) : new SqlError(102, "Incorrect syntax (the SQL Server stand-in could not read the statement: " + e.Message + ")", 15);

        static List<(string name, string type)> ParseParamDecl(string decl)
        {
            var r = new List<(string, string)>();
            if (string.IsNullOrWhiteSpace(decl)) return r;
            var t = Lexer.Lex(decl);
            int i = 0;
            while (i < t.Count)
            {
                if (t[i].Kind != Tk.Var) { i++; continue; }
                string name = t[i].Text; i++;
                var sb = new StringBuilder();
                int depth = 0;
                while (i < t.Count && !(depth == 0 && t[i].Kind == Tk.Comma))
                {
                    if (t[i].Kind == Tk.LParen) depth++;
                    if (t[i].Kind == Tk.RParen) depth--;
                    if (!t[i].Is("OUTPUT") && !t[i].Is("OUT")) sb.Append(t[i].Text);
                    i++;
                }
                r.Add((name, sb.ToString().ToLowerInvariant()));
            }
            return r;
        }

        // ================= statements

        void Exec(Stmt st, IResultSink sink)
        {
            if (Killed) throw new SqlError(596, "Cannot continue the execution because the session is in the kill state.", 20);
            switch (st)
            {
                case BlockStmt b: foreach (var s in b.Body) Exec(s, sink); return;
                case IfStmt f:
                    if (Condition(f.Cond)) Exec(f.Then, sink);
                    else if (f.Else != null) Exec(f.Else, sink);
                    return;
                case WhileStmt w:
                    int guard = 0;
                    while (Condition(w.Cond))
                    {
                        // SQL Server has no such limit. Here a WHILE loop fails with 50000 after
                        // one million iterations.
                        if (++guard > 1000000) throw new SqlError(50000, "WHILE loop ran too long.");
                        try { Exec(w.Body, sink); }
                        catch (BreakSignal) { break; }
                        catch (ContinueSignal) { }
                    }
                    return;
                case TryStmt t:
                    try { Exec(t.Try, sink); }
                    catch (SqlError e) { _lastError = e.Message; _lastErrorNumber = e.Number; Exec(t.Catch, sink); }
                    catch (SqliteException e) { var m = MapError(e); _lastError = m.Message; _lastErrorNumber = m.Number; Exec(t.Catch, sink); }
                    return;
                case SimpleStmt s:
                    try { ExecSimple(s, sink); }
                    catch (SqliteException e) { throw MapError(e); }
                    return;
            }
        }

        bool Condition(List<Token> cond)
        {
            var t = new List<Token> { Token.Id("CASE"), Token.Id("WHEN") };
            t.AddRange(cond);
            t.AddRange(new[] { Token.Id("THEN"), new Token(Tk.Number, "1"), Token.Id("ELSE"), new Token(Tk.Number, "0"), Token.Id("END") });
            var v = Scalar(t);
            return v is long l && l == 1;
        }

        object Scalar(List<Token> expr)
        {
            var t = new List<Token> { Token.Id("SELECT") };
            t.AddRange(expr);
            var tr = new Translator(this);
            string sql = tr.Translate(t);
            EnsureVirtual();
            var (cols, rows) = Query(sql, tr.ParamsUsed);
            return rows.Count > 0 ? rows[0][0] : DBNull.Value;
        }

        void Done(IResultSink sink, long? count, bool select = false)
        {
            sink.Done(_scope.InProc, _noCount ? null : count, select);
        }

        void ExecSimple(SimpleStmt s, IResultSink sink)
        {
            var t = s.T;
            string kw = s.Kw ?? "";
            switch (kw)
            {
                case "SELECT": ExecSelect(t, sink); return;
                case "WITH":
                    {
                        int main = t.FindIndex(x => x.Is("INSERT") || x.Is("UPDATE") || x.Is("DELETE"));
                        if (main < 0) ExecSelect(t, sink);
                        else { long n = NonQuery(t); Done(sink, n); }
                        return;
                    }
                case "INSERT": ExecInsert(t, sink); return;
                case "UPDATE":
                    {
                        int outAt = t.FindIndex(x => x.Is("OUTPUT"));
                        if (outAt > 0) { ExecUpdateOutput(t, outAt, sink); return; }
                        long n = NonQuery(RewriteUpdate(t)); _rowCount = n; Done(sink, n); return;
                    }
                case "DELETE": { long n = NonQuery(RewriteDelete(t)); _rowCount = n; Done(sink, n); return; }
                case "TRUNCATE": { Run("DELETE FROM " + Translator.Text(t[2])); Done(sink, null); return; }
                case "DECLARE": ExecDeclare(t); return;
                case "SET": ExecSet(t, sink); return;
                case "EXEC": case "EXECUTE": ExecExec(t, sink, null); return;
                case "USE":
                    {
                        if (TranCount > 0) throw new SqlError(226, "USE statement not allowed within multi-statement transaction.");
                        string db = t[1].Text;
                        if (Server.PathOf(db) == null) throw new SqlError(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.");
                        Open(Server.CanonicalName(db));
                        sink.Info($"Changed database context to '{CurrentDatabase}'.");
                        Done(sink, null);
                        return;
                    }
                case "CREATE": ExecCreate(t, sink); return;
                case "ALTER": ExecAlter(t, sink); return;
                case "DROP": ExecDrop(t, sink); return;
                case "BEGIN":
                    if (TranCount == 0) Run("BEGIN");
                    TranCount++;
                    Done(sink, null);
                    return;
                case "COMMIT":
                    if (TranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                    if (--TranCount == 0) { Run("COMMIT"); LastTranEndWasCommit = true; }
                    Done(sink, null);
                    return;
                case "ROLLBACK":
                    {
                        if (TranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                        string sp = t.Count > 2 ? t[2].Text : null;
                        // A name that is not a known savepoint rolls back the whole transaction
                        // here. SQL Server raises an error for a name that is neither a savepoint
                        // nor the outermost transaction's name.
                        if (sp != null && _savepoints.Contains(sp)) { Run("ROLLBACK TO \"" + sp + "\""); }
                        else { Run("ROLLBACK"); TranCount = 0; LastTranEndWasCommit = false; _savepoints.Clear(); }
                        Done(sink, null);
                        return;
                    }
                case "SAVE":
                    {
                        string sp = t.Count > 2 ? t[2].Text : "x";
                        if (TranCount == 0) throw new SqlError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.");
                        Run("SAVEPOINT \"" + sp + "\""); _savepoints.Add(sp);
                        Done(sink, null);
                        return;
                    }
                case "PRINT": sink.Info(Convert.ToString(Scalar(t.GetRange(1, t.Count - 1)), CultureInfo.InvariantCulture)); return;
                case "RAISERROR": ExecRaiserror(t, sink); return;
                case "THROW":
                    {
                        // THROW without arguments rethrows the session's last reported error from
                        // anywhere, giving 50000 with an empty message when there is none yet. SQL
                        // Server accepts THROW without arguments only inside a CATCH block.
                        if (t.Count == 1) throw new SqlError(_lastErrorNumber == 0 ? 50000 : _lastErrorNumber, _lastError);
                        var args = SplitArgs(t, 1, t.Count);
                        throw new SqlError(Convert.ToInt32(Scalar(args[0])), Convert.ToString(Scalar(args[1])));
                    }
                case "RETURN":
                    if (t.Count > 1) _scope.ReturnValue = Convert.ToInt32(Scalar(t.GetRange(1, t.Count - 1)));
                    throw new ReturnSignal();
                case "BREAK": throw new BreakSignal();
                case "CONTINUE": throw new ContinueSignal();
                case "BACKUP": ExecBackup(t, sink); return;
                case "RESTORE": ExecRestore(t, sink); return;
                // These statements are accepted and do nothing. Permissions are not changed, DBCC
                // checks and CHECKPOINT do not run, and WAITFOR returns at once instead of waiting
                // as on SQL Server.
                case "GRANT": case "DENY": case "REVOKE": case "DBCC": case "CHECKPOINT": case "WAITFOR":
                    Done(sink, null); return;
                case "END": case "ELSE":
                    throw new SqlError(156, $"Incorrect syntax near the keyword '{kw}'.");
                default:
                    throw new SqlError(102, $"Incorrect syntax near '{t[0].Text}'.");
            }
        }

        readonly HashSet<string> _savepoints = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        void ExecRaiserror(List<Token> t, IResultSink sink)
        {
            int open = t.FindIndex(x => x.Kind == Tk.LParen);
            int close = Translator.Match(t, open);
            var args = SplitArgs(t, open + 1, close);
            string msg = Convert.ToString(Scalar(args[0]), CultureInfo.InvariantCulture);
            int sev = args.Count > 1 ? Convert.ToInt32(Scalar(args[1])) : 16;
            for (int i = 3; i < args.Count; i++)
            {
                string v = Convert.ToString(Scalar(args[i]), CultureInfo.InvariantCulture);
                int at = msg.IndexOf('%');
                while (at >= 0 && at + 1 < msg.Length && !char.IsLetter(msg[at + 1])) at = msg.IndexOf('%', at + 1);
                // Only a '%' followed by a letter is replaced, and always as two characters with
                // the value, in argument order. Width, precision and flags such as %5d are not
                // applied and the placeholder stays in the text, while %ls loses only "%l". SQL
                // Server formats these as printf-style specifications.
                if (at >= 0) msg = msg.Substring(0, at) + v + msg.Substring(at + 2);
            }
            if (sev <= 10) { sink.Info(msg); return; }
            throw new SqlError(50000, msg, sev);
        }

        static List<List<Token>> SplitArgs(List<Token> t, int from, int to)
        {
            var r = new List<List<Token>>(); var cur = new List<Token>();
            int depth = 0;
            for (int i = from; i < to; i++)
            {
                if (t[i].Kind == Tk.LParen) depth++;
                if (t[i].Kind == Tk.RParen) depth--;
                if (depth == 0 && t[i].Kind == Tk.Comma) { r.Add(cur); cur = new List<Token>(); continue; }
                if (t[i].Kind == Tk.Semi && depth == 0) break;
                cur.Add(t[i]);
            }
            if (cur.Count > 0) r.Add(cur);
            return r;
        }

        // ---------------- DECLARE / SET

        void ExecDeclare(List<Token> t)
        {
            int i = 1;
            while (i < t.Count)
            {
                if (t[i].Kind == Tk.Comma) { i++; continue; }
                if (t[i].Kind != Tk.Var) throw new SqlError(102, $"Incorrect syntax near '{t[i].Text}'.");
                string name = t[i].Text; i++;
                if (i < t.Count && t[i].Is("AS")) i++;
                if (i < t.Count && t[i].Is("TABLE"))
                {
                    int close = Translator.Match(t, i + 1);
                    string tv = TableVarName(name);
                    var def = new List<Token> { Token.Id("CREATE"), Token.Id("TABLE"), Token.Id(tv, true) };
                    def.AddRange(t.GetRange(i + 1, close - i));
                    CreateTable(def, 2, true);
                    _scope.TempTables.Add(tv);
                    _scope.Vars[name] = new Variable { Type = "table", Value = tv };
                    i = close + 1; continue;
                }
                if (i < t.Count && t[i].Is("CURSOR")) throw new SqlError(50000, "Cursors are not supported by the SQL Server stand-in.");
                var type = new StringBuilder();
                int depth = 0;
                while (i < t.Count && !(depth == 0 && (t[i].Kind == Tk.Comma || t[i].IsOp("="))))
                {
                    if (t[i].Kind == Tk.LParen) depth++;
                    if (t[i].Kind == Tk.RParen) depth--;
                    type.Append(t[i].Text); i++;
                }
                var v = new Variable { Type = type.ToString().ToLowerInvariant(), Value = DBNull.Value };
                _scope.Vars[name] = v;
                if (i < t.Count && t[i].IsOp("="))
                {
                    i++; int s = i; depth = 0;
                    while (i < t.Count && !(depth == 0 && t[i].Kind == Tk.Comma))
                    {
                        if (t[i].Kind == Tk.LParen) depth++;
                        if (t[i].Kind == Tk.RParen) depth--;
                        i++;
                    }
                    v.Value = Coerce(v.Type, Scalar(t.GetRange(s, i - s)));
                }
            }
        }

        string TableVarName(string var) => "@tv_" + var.TrimStart('@').ToLowerInvariant();

        public string TableVar(string var)
        {
            return _scope.Vars.TryGetValue(var, out var v) && v.Type == "table" ? (string)v.Value : null;
        }

        void ExecSet(List<Token> t, IResultSink sink)
        {
            if (t.Count > 1 && t[1].Kind == Tk.Var)
            {
                string name = t[1].Text;
                if (!_scope.Vars.TryGetValue(name, out var v)) throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15);
                string op = t[2].Text;
                var expr = t.GetRange(3, t.Count - 3);
                if (op != "=")
                {
                    var e = new List<Token> { t[1], Token.Op(op.Substring(0, 1)), new Token(Tk.LParen, "(") };
                    e.AddRange(expr); e.Add(new Token(Tk.RParen, ")"));
                    expr = e;
                }
                v.Value = Coerce(v.Type, Scalar(expr));
                return;
            }
            string opt = t.Count > 1 ? t[1].Upper : "";
            string val = t.Count > 2 ? t[t.Count - 1].Upper : "";
            switch (opt)
            {
                // Only these three options take effect. ANSI_NULLS, XACT_ABORT, DATEFORMAT,
                // DATEFIRST, LANGUAGE, ROWCOUNT, IDENTITY_INSERT, TRANSACTION ISOLATION LEVEL and
                // the rest are accepted and ignored, where SQL Server changes the session's
                // behaviour.
                case "NOCOUNT": _noCount = val == "ON"; break;
                case "NO_BROWSETABLE": _browse = val == "ON"; break;
                case "FMTONLY": _fmtOnly = val == "ON"; break;
            }
        }

        // ---------------- SELECT

        sealed class SelectShape
        {
            public List<Token> Tokens;
            public List<string> Assign;       // variable per column when the SELECT assigns
            public Dictionary<int, string> Hints = new Dictionary<int, string>();
            public List<Token> Into;
        }

        static readonly HashSet<string> ListEnd = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "FOR", "OPTION" };

        SelectShape ShapeSelect(List<Token> t)
        {
            var shape = new SelectShape();
            int sel = t.FindIndex(x => x.Is("SELECT"));
            if (t[0].Is("WITH"))
            {
                // the main SELECT comes after the last CTE body at depth 0
                int depth = 0;
                for (int i = 0; i < t.Count; i++)
                {
                    if (t[i].Kind == Tk.LParen) depth++;
                    else if (t[i].Kind == Tk.RParen) depth--;
                    else if (depth == 0 && t[i].Is("SELECT")) { sel = i; break; }
                }
            }
            int start = sel + 1;
            if (start < t.Count && (t[start].Is("DISTINCT") || t[start].Is("ALL"))) start++;
            if (start < t.Count && t[start].Is("TOP"))
            {
                start += t[start + 1].Kind == Tk.LParen ? Translator.Match(t, start + 1) - start + 1 : 2;
                if (start < t.Count && t[start].Is("PERCENT")) start++;
                if (start + 1 < t.Count && t[start].Is("WITH") && t[start + 1].Is("TIES")) start += 2;
            }
            int end = start, d = 0;
            for (; end < t.Count; end++)
            {
                if (t[end].Kind == Tk.LParen) d++;
                else if (t[end].Kind == Tk.RParen) d--;
                else if (d == 0 && t[end].Kind == Tk.Ident && !t[end].Quoted && ListEnd.Contains(t[end].Text)) break;
            }
            var items = SplitArgs(t, start, end);
            var outList = new List<Token>();
            bool star = false;
            bool assigning = items.Count > 0 && items[0].Count > 2 && items[0][0].Kind == Tk.Var && items[0][1].Kind == Tk.Op && items[0][1].Text.EndsWith("=");
            if (assigning) shape.Assign = new List<string>();
            for (int k = 0; k < items.Count; k++)
            {
                var it = items[k];
                if (k > 0) outList.Add(new Token(Tk.Comma, ","));
                if (assigning)
                {
                    shape.Assign.Add(it[0].Text);
                    var expr = it.GetRange(2, it.Count - 2);
                    if (it[1].Text != "=") { expr.Insert(0, Token.Op(it[1].Text.Substring(0, 1))); expr.Insert(0, it[0]); }
                    outList.AddRange(expr);
                    continue;
                }
                if (it.Count > 2 && it[0].Kind == Tk.Ident && it[1].IsOp("="))
                {
                    // alias = expr
                    var expr = it.GetRange(2, it.Count - 2);
                    Hint(shape, k, expr);
                    outList.AddRange(expr); outList.Add(Token.Id("AS")); outList.Add(Token.Id(it[0].Text, true));
                    continue;
                }
                bool simple = it.Count == 1 && (it[0].Kind == Tk.Ident || it[0].IsOp("*")) ||
                    it.Count >= 3 && it.Count % 2 == 1 && Enumerable.Range(0, it.Count).All(i => i % 2 == 1 ? it[i].Kind == Tk.Dot : it[i].Kind == Tk.Ident || it[i].IsOp("*"));
                if (it.Any(x => x.IsOp("*")) && simple) star = true;
                int aliasAt = AliasIndex(it);
                var body = aliasAt >= 0 ? it.GetRange(0, it[aliasAt - 1].Is("AS") ? aliasAt - 1 : aliasAt) : it;
                Hint(shape, k, body);
                outList.AddRange(body);
                if (aliasAt >= 0) { outList.Add(Token.Id("AS")); outList.Add(Token.Id(it[aliasAt].Text, true)); }
                else if (!simple) { outList.Add(Token.Id("AS")); outList.Add(Token.Id("", true)); }
            }
            if (star) shape.Hints.Clear();
            var r = t.GetRange(0, start);
            r.AddRange(outList);
            // SELECT ... INTO target FROM
            if (end < t.Count && t[end].Is("INTO"))
            {
                shape.Into = new List<Token>();
                int j = end + 1;
                while (j < t.Count && (t[j].Kind == Tk.Ident || t[j].Kind == Tk.Dot) && !(t[j].Kind == Tk.Ident && !t[j].Quoted && ListEnd.Contains(t[j].Text))) shape.Into.Add(t[j++]);
                r.AddRange(t.GetRange(j, t.Count - j));
            }
            else r.AddRange(t.GetRange(end, t.Count - end));
            shape.Tokens = r;
            return shape;
        }

        static int AliasIndex(List<Token> it)
        {
            if (it.Count < 2) return -1;
            var last = it[it.Count - 1];
            var prev = it[it.Count - 2];
            bool aliasTok = (last.Kind == Tk.Ident && (last.Quoted || !IsKeyword(last.Text))) || last.Kind == Tk.String;
            if (!aliasTok) return -1;
            if (prev.Is("AS")) return it.Count - 1;
            if (prev.Kind == Tk.Dot) return -1;
            if (prev.Kind == Tk.Ident || prev.Kind == Tk.RParen || prev.Kind == Tk.Number || prev.Kind == Tk.String || prev.Kind == Tk.Var || prev.Is("END")) return it.Count - 1;
            return -1;
        }

        static bool IsKeyword(string w) => w.Equals("END", StringComparison.OrdinalIgnoreCase) || w.Equals("NULL", StringComparison.OrdinalIgnoreCase) ||
            w.Equals("DESC", StringComparison.OrdinalIgnoreCase) || w.Equals("ASC", StringComparison.OrdinalIgnoreCase);

        void Hint(SelectShape shape, int k, List<Token> expr)
        {
            if (expr.Count == 0) return;
            var f = expr[0];
            if (expr.Count == 1 && f.Kind == Tk.Var)
            {
                if (_scope.Vars.TryGetValue(f.Text, out var v) && v.Type != null) shape.Hints[k] = v.Type;
                else if (f.Text.Equals("@@IDENTITY", StringComparison.OrdinalIgnoreCase)) shape.Hints[k] = "numeric(38,0)";
                else if (f.Text.Equals("@@ROWCOUNT", StringComparison.OrdinalIgnoreCase) || f.Text.Equals("@@TRANCOUNT", StringComparison.OrdinalIgnoreCase)) shape.Hints[k] = "int";
                return;
            }
            if (f.Kind != Tk.Ident || expr.Count < 3 || expr[1].Kind != Tk.LParen) return;
            int close;
            try { close = Translator.Match(expr, 1); } catch { return; }
            if (close != expr.Count - 1) return;
            switch (f.Text.ToUpperInvariant())
            {
                case "CONVERT": case "TRY_CONVERT":
                    {
                        var sb = new StringBuilder(); int d = 0;
                        for (int i = 2; i < close && !(d == 0 && expr[i].Kind == Tk.Comma); i++)
                        { if (expr[i].Kind == Tk.LParen) d++; if (expr[i].Kind == Tk.RParen) d--; sb.Append(expr[i].Text); }
                        shape.Hints[k] = sb.ToString().ToLowerInvariant();
                        break;
                    }
                case "CAST": case "TRY_CAST":
                    {
                        int asAt = -1, d = 0;
                        for (int i = 2; i < close; i++)
                        { if (expr[i].Kind == Tk.LParen) d++; else if (expr[i].Kind == Tk.RParen) d--; else if (d == 0 && expr[i].Is("AS")) asAt = i; }
                        if (asAt > 0) shape.Hints[k] = string.Concat(expr.GetRange(asAt + 1, close - asAt - 1).Select(x => x.Text)).ToLowerInvariant();
                        break;
                    }
                case "GETDATE": case "GETUTCDATE": case "DATEADD": case "SYSDATETIME": case "SYSUTCDATETIME": shape.Hints[k] = "datetime"; break;
                case "NEWID": shape.Hints[k] = "uniqueidentifier"; break;
                case "COUNT": case "LEN": case "CHARINDEX": case "DATEDIFF": case "DATEPART": case "DB_ID": case "OBJECT_ID": case "YEAR": case "MONTH": case "DAY": shape.Hints[k] = "int"; break;
                case "COUNT_BIG": shape.Hints[k] = "bigint"; break;
                case "MAX": case "MIN":
                    // The latest/earliest of a datetime column (table.column) stays a datetime, also when no row answers.
                    if (close == 5 && expr[2].Kind == Tk.Ident && expr[3].Kind == Tk.Dot && expr[4].Kind == Tk.Ident &&
                        ColumnsOfType("datetime").TryGetValue(expr[2].Text, out var dates) && dates.Contains(expr[4].Text))
                        shape.Hints[k] = "datetime";
                    break;
                case "SCOPE_IDENTITY": case "IDENT_CURRENT": shape.Hints[k] = "numeric(38,0)"; break;
            }
        }

        void ExecSelect(List<Token> t, IResultSink sink)
        {
            var shape = ShapeSelect(t);
            var tr = new Translator(this);
            if (shape.Into != null)
            {
                string target = string.Concat(shape.Into.Select(x => x.Text));
                bool temp = target.StartsWith("#");
                string sqlSel = tr.Translate(shape.Tokens);
                EnsureVirtual();
                string name = Translator.Emit(tr.TranslateNames(shape.Into));
                // The new table comes from SQLite's CREATE TABLE AS, and nothing is added to
                // __identity. An identity column of the source is therefore not carried into the
                // new table, as SQL Server usually does with SELECT INTO.
                long n = Exec((temp ? "CREATE TEMP TABLE " : "CREATE TABLE ") + name + " AS " + sqlSel, tr.ParamsUsed);
                if (temp) _scope.TempTables.Add(target);
                n = Convert.ToInt64(Query("SELECT COUNT(*) FROM " + name).rows[0][0]);
                _rowCount = n;
                Done(sink, n);
                return;
            }
            string sql = tr.Translate(shape.Tokens);
            EnsureVirtual();
            var (cols, rows) = Query(sql, tr.ParamsUsed, shape.Hints, _browse);
            if (shape.Assign != null)
            {
                if (rows.Count > 0)
                {
                    var last = rows[rows.Count - 1];
                    for (int i = 0; i < shape.Assign.Count; i++)
                    {
                        if (!_scope.Vars.TryGetValue(shape.Assign[i], out var v)) throw new SqlError(137, $"Must declare the scalar variable \"{shape.Assign[i]}\".", 15);
                        v.Value = Coerce(v.Type, ToStorage(last[i]));
                    }
                }
                _rowCount = rows.Count;
                Done(sink, rows.Count);
                return;
            }
            _rowCount = rows.Count;
            // Under FMTONLY, the query is still run here and only its rows are dropped before
            // sending. SQL Server returns the metadata without executing the statement.
            if (_fmtOnly) rows.Clear();
            sink.ResultSet(cols, rows);
            Done(sink, rows.Count, true);
        }

        // ---------------- INSERT

        void ExecInsert(List<Token> t, IResultSink sink)
        {
            int i = 1;
            if (t[i].Is("INTO")) i++;
            int nameStart = i;
            while (i + 1 < t.Count && t[i + 1].Kind == Tk.Dot) i += 2;
            if (i + 1 < t.Count && t[i].Kind == Tk.Dot) i++;
            var nameToks = t.GetRange(nameStart, i - nameStart + 1);
            string table = nameToks[nameToks.Count - 1].Text;
            i++;
            List<string> colList = null;
            int afterCols = i;
            if (i < t.Count && t[i].Kind == Tk.LParen)
            {
                int close = Translator.Match(t, i);
                colList = SplitArgs(t, i + 1, close).Select(a => a[a.Count - 1].Text).ToList();
                afterCols = close + 1;
            }
            string realTable = TableVar(table) ?? table;
            var info = TableInfo(realTable);
            if (afterCols < t.Count && (t[afterCols].Is("EXEC") || t[afterCols].Is("EXECUTE")))
            {
                var collector = new ResultCollector();
                ExecExec(t.GetRange(afterCols, t.Count - afterCols), collector, null);
                // SQL Server reports the procedure's own error number and severity. Here the first
                // collected message, already prefixed "Msg n:", is raised again as error 50000.
                if (collector.Errors.Count > 0) throw new SqlError(50000, collector.Errors[0]);
                var cols = colList ?? info.Where(c => !c.identity).Select(c => c.name).ToList();
                long count = 0;
                foreach (var set in collector.Sets)
                    foreach (var row in set.rows)
                    {
                        var names = string.Join(",", cols.Select(c => Quote(c)));
                        var ps = string.Join(",", cols.Select((c, k) => "@__v" + k));
                        using var cmd = Command($"INSERT INTO {Quote(realTable)} ({names}) VALUES ({ps})");
                        for (int k = 0; k < cols.Count; k++) cmd.Parameters.AddWithValue("@__v" + k, k < row.Length ? ToStorage(row[k]) ?? DBNull.Value : DBNull.Value);
                        count += cmd.ExecuteNonQuery();
                    }
                _rowCount = count;
                TrackIdentity(realTable);
                Done(sink, count);
                return;
            }
            var tokens = new List<Token>(t);
            if (colList == null && info.Any(c => c.identity) && afterCols < t.Count && !t[afterCols].Is("DEFAULT"))
            {
                var ins = new List<Token> { new Token(Tk.LParen, "(") };
                foreach (var c in info.Where(c => !c.identity)) { if (ins.Count > 1) ins.Add(new Token(Tk.Comma, ",")); ins.Add(Token.Id(c.name, true)); }
                ins.Add(new Token(Tk.RParen, ")"));
                tokens.InsertRange(afterCols, ins);
            }
            // INSERT ... SELECT: shape the select list (aliases, no TOP issues)
            int selAt = tokens.FindIndex(afterCols, x => x.Is("SELECT"));
            if (selAt >= 0)
            {
                var shape = ShapeSelect(tokens.GetRange(selAt, tokens.Count - selAt));
                tokens = tokens.GetRange(0, selAt).Concat(shape.Tokens).ToList();
            }
            long n = NonQuery(tokens);
            _rowCount = n;
            TrackIdentity(realTable);
            Done(sink, n);
        }

        void TrackIdentity(string table)
        {
            var col = IdentityColumn(table);
            if (col == null) return;
            var r = Query($"SELECT {Quote(col)} FROM {Quote(table)} WHERE rowid = last_insert_rowid()").rows;
            if (r.Count > 0) { _identity = r[0][0]; Server.LastIdentity[CurrentDatabase + "." + table] = r[0][0]; }
        }

        // ---------------- UPDATE / DELETE with FROM

        /// <summary>
        /// UPDATE table SET ... OUTPUT deleted.col, ... WHERE ...: the rows the update takes, with their values before it,
        /// as a result set (read first with the same WHERE), then the update itself. inserted.* is not supported.
        /// </summary>
        void ExecUpdateOutput(List<Token> t, int outAt, IResultSink sink)
        {
            int setAt = t.FindIndex(x => x.Is("SET"));
            int whereAt = t.FindIndex(outAt, x => x.Is("WHERE"));
            int end = whereAt < 0 ? t.Count : whereAt;
            if (t.Skip(setAt).Take(outAt - setAt).Any(x => x.Is("FROM")))
                throw new SqlError(50000, "UPDATE ... FROM ... OUTPUT is not supported by the SQL Server stand-in.");
            var select = new List<Token> { Token.Id("SELECT") };
            for (int i = outAt + 1; i < end; i++)
            {
                if (t[i].Is("inserted")) throw new SqlError(50000, "OUTPUT inserted.* is not supported by the SQL Server stand-in.");
                if (t[i].Is("deleted") && i + 1 < end && t[i + 1].Kind == Tk.Dot) { i++; continue; }
                select.Add(t[i]);
            }
            select.Add(Token.Id("FROM"));
            select.AddRange(t.GetRange(1, setAt - 1));
            var where = whereAt < 0 ? new List<Token>() : t.GetRange(whereAt, t.Count - whereAt);
            select.AddRange(where);
            ExecSelect(select, sink);
            var update = t.GetRange(0, outAt);
            update.AddRange(where);
            _rowCount = NonQuery(RewriteUpdate(update));
        }

        List<Token> RewriteUpdate(List<Token> t)
        {
            int setAt = t.FindIndex(x => x.Is("SET"));
            var target = t.GetRange(1, setAt - 1);
            if (target.Count > 0 && target[0].Is("TOP")) throw new SqlError(50000, "UPDATE TOP is not supported by the SQL Server stand-in.");
            int fromAt = -1, whereAt = -1, d = 0;
            for (int i = setAt; i < t.Count; i++)
            {
                if (t[i].Kind == Tk.LParen) d++;
                else if (t[i].Kind == Tk.RParen) d--;
                else if (d == 0 && t[i].Is("FROM") && fromAt < 0) fromAt = i;
                else if (d == 0 && t[i].Is("WHERE") && whereAt < 0) whereAt = i;
            }
            if (fromAt < 0)
            {
                // strip qualifiers in SET a.col = ...
                return StripSetQualifiers(t, setAt, whereAt < 0 ? t.Count : whereAt);
            }
            string targetName = target[target.Count - 1].Text;
            var assigns = SplitArgs(t, setAt + 1, fromAt);
            var from = t.GetRange(fromAt + 1, (whereAt < 0 ? t.Count : whereAt) - fromAt - 1);
            var where = whereAt < 0 ? new List<Token>() : t.GetRange(whereAt, t.Count - whereAt);
            string realTable = AliasTable(from, targetName, out bool inFrom) ?? targetName;
            var sub = new List<Token> { Token.Id("SELECT"), Token.Id(targetName, true), new Token(Tk.Dot, "."), Token.Id("rowid"), Token.Id("AS"), Token.Id("__rid") };
            var set = new List<Token>();
            for (int k = 0; k < assigns.Count; k++)
            {
                var a = assigns[k];
                int eq = a.FindIndex(x => x.Kind == Tk.Op && x.Text.EndsWith("="));
                string col = a[eq - 1].Text;
                var expr = a.GetRange(eq + 1, a.Count - eq - 1);
                if (a[eq].Text != "=") { expr.Insert(0, Token.Op(a[eq].Text.Substring(0, 1))); expr.Insert(0, a[eq - 1]); }
                sub.Add(new Token(Tk.Comma, ",")); sub.AddRange(expr); sub.Add(Token.Id("AS")); sub.Add(Token.Id("__v" + k));
                if (set.Count > 0) set.Add(new Token(Tk.Comma, ","));
                set.Add(Token.Id(col, true)); set.Add(Token.Op("=")); set.Add(Token.Id("__s")); set.Add(new Token(Tk.Dot, ".")); set.Add(Token.Id("__v" + k));
            }
            sub.Add(Token.Id("FROM"));
            if (!inFrom) { sub.Add(Token.Id(targetName, true)); sub.Add(new Token(Tk.Comma, ",")); }
            sub.AddRange(from); sub.AddRange(where);
            var r = new List<Token> { Token.Id("UPDATE"), Token.Id(realTable, realTable != targetName || target[target.Count - 1].Quoted), Token.Id("AS"), Token.Id("__u"), Token.Id("SET") };
            r.AddRange(set);
            r.Add(Token.Id("FROM")); r.Add(new Token(Tk.LParen, "(")); r.AddRange(sub); r.Add(new Token(Tk.RParen, ")")); r.Add(Token.Id("AS")); r.Add(Token.Id("__s"));
            r.Add(Token.Id("WHERE")); r.Add(Token.Id("__u")); r.Add(new Token(Tk.Dot, ".")); r.Add(Token.Id("rowid")); r.Add(Token.Op("="));
            r.Add(Token.Id("__s")); r.Add(new Token(Tk.Dot, ".")); r.Add(Token.Id("__rid"));
            if (realTable.StartsWith("#")) r[1].Quoted = true;
            return r;
        }

        static readonly HashSet<string> FromWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "JOIN", "ON", "INNER", "LEFT", "RIGHT", "OUTER", "CROSS", "FULL", "AND", "OR", "NOT", "AS", "FROM", "WHERE", "IS", "NULL", "IN", "LIKE", "GROUP", "ORDER", "BY", "HAVING", "EXISTS", "SELECT", "BETWEEN" };

        /// <summary>In a FROM clause, the table that an alias names (or the name itself when it is a table there).</summary>
        static string AliasTable(List<Token> from, string alias, out bool present)
        {
            present = false;
            int depth = 0;
            for (int k = 0; k < from.Count; k++)
            {
                var x = from[k];
                if (x.Kind == Tk.LParen) { depth++; continue; }
                if (x.Kind == Tk.RParen) { depth--; continue; }
                if (depth != 0 || x.Kind != Tk.Ident || (!x.Quoted && FromWords.Contains(x.Text))) continue;
                bool dotted = k + 1 < from.Count && from[k + 1].Kind == Tk.Dot || k > 0 && from[k - 1].Kind == Tk.Dot;
                if (dotted) continue;
                int a = k + 1;
                if (a < from.Count && from[a].Is("AS")) a++;
                bool hasAlias = a < from.Count && from[a].Kind == Tk.Ident && !(a + 1 < from.Count && from[a + 1].Kind == Tk.Dot) && (from[a].Quoted || !FromWords.Contains(from[a].Text));
                if (hasAlias && from[a].Text.Equals(alias, StringComparison.OrdinalIgnoreCase)) { present = true; return x.Text; }
                if (x.Text.Equals(alias, StringComparison.OrdinalIgnoreCase)) { present = true; return x.Text; }
                if (hasAlias) k = a;
            }
            return null;
        }

        static List<Token> StripSetQualifiers(List<Token> t, int setAt, int end)
        {
            var r = new List<Token>(t.GetRange(0, setAt + 1));
            var assigns = SplitArgs(t, setAt + 1, end);
            for (int k = 0; k < assigns.Count; k++)
            {
                var a = assigns[k];
                int eq = a.FindIndex(x => x.Kind == Tk.Op && x.Text.EndsWith("="));
                if (k > 0) r.Add(new Token(Tk.Comma, ","));
                var col = a[eq - 1];
                r.Add(col);
                if (a[eq].Text != "=") { r.Add(Token.Op("=")); r.Add(col); r.Add(Token.Op(a[eq].Text.Substring(0, 1))); r.Add(new Token(Tk.LParen, "(")); r.AddRange(a.GetRange(eq + 1, a.Count - eq - 1)); r.Add(new Token(Tk.RParen, ")")); }
                else r.AddRange(a.GetRange(eq, a.Count - eq));
            }
            r.AddRange(t.GetRange(end, t.Count - end));
            return r;
        }

        List<Token> RewriteDelete(List<Token> t)
        {
            int i = 1;
            if (t[i].Is("TOP")) throw new SqlError(50000, "DELETE TOP is not supported by the SQL Server stand-in.");
            if (t[i].Is("FROM")) i++;
            int nameStart = i;
            while (i + 1 < t.Count && t[i + 1].Kind == Tk.Dot) i += 2;
            var nameToks = t.GetRange(nameStart, i - nameStart + 1);
            string target = nameToks[nameToks.Count - 1].Text;
            int rest = i + 1;
            int fromAt = -1, d = 0;
            for (int k = rest; k < t.Count; k++)
            {
                if (t[k].Kind == Tk.LParen) d++;
                else if (t[k].Kind == Tk.RParen) d--;
                else if (d == 0 && t[k].Is("FROM")) { fromAt = k; break; }
                else if (d == 0 && t[k].Is("WHERE")) break;
            }
            if (fromAt < 0)
            {
                var r0 = new List<Token> { Token.Id("DELETE"), Token.Id("FROM") };
                r0.AddRange(nameToks);
                // DELETE FROM t alias WHERE ... : drop an alias, SQLite takes none
                int k = rest;
                if (k < t.Count && t[k].Kind == Tk.Ident && !t[k].Is("WHERE"))
                {
                    string alias = t[k].Text; k++;
                    var tail = t.GetRange(k, t.Count - k).Select(x => x.Kind == Tk.Ident && x.Text.Equals(alias, StringComparison.OrdinalIgnoreCase) ? Token.Id(target, true) : x);
                    r0.AddRange(tail);
                }
                else r0.AddRange(t.GetRange(rest, t.Count - rest));
                return r0;
            }
            var from = t.GetRange(fromAt + 1, t.Count - fromAt - 1);
            string realTable = AliasTable(from, target, out _) ?? target;
            var r = new List<Token> { Token.Id("DELETE"), Token.Id("FROM"), Token.Id(realTable, true), Token.Id("WHERE"), Token.Id("rowid"), Token.Id("IN"),
                new Token(Tk.LParen, "("), Token.Id("SELECT"), Token.Id(target, true), new Token(Tk.Dot, "."), Token.Id("rowid"), Token.Id("FROM") };
            r.AddRange(from);
            r.Add(new Token(Tk.RParen, ")"));
            return r;
        }

        long NonQuery(List<Token> t)
        {
            var tr = new Translator(this);
            string sql = tr.Translate(t);
            EnsureVirtual();
            if (_fmtOnly) return 0;
            return Exec(sql, tr.ParamsUsed);
        }

        // ---------------- EXEC

        void ExecExec(List<Token> t, IResultSink sink, Scope into)
        {
            int i = 1;
            if (t.Count > 1 && t[1].Kind == Tk.LParen)
            {
                int close = Translator.Match(t, 1);
                string sql = Convert.ToString(Scalar(t.GetRange(2, close - 2)), CultureInfo.InvariantCulture);
                var saved = _scope;
                _scope = new Scope { InProc = saved.InProc };
                try { foreach (var st in Parser.Parse(sql)) Exec(st, sink); }
                catch (ReturnSignal) { }
                finally { _scope = saved; }
                return;
            }
            string retVar = null;
            if (t[i].Kind == Tk.Var && i + 1 < t.Count && t[i + 1].IsOp("=")) { retVar = t[i].Text; i += 2; }
            int nameStart = i;
            while (i + 1 < t.Count && t[i + 1].Kind == Tk.Dot) i += 2;
            string name = string.Join(".", t.GetRange(nameStart, i - nameStart + 1).Where(x => x.Kind != Tk.Dot).Select(x => x.Text));
            if (t[nameStart].Kind == Tk.Var) name = Convert.ToString(_scope.Vars[t[nameStart].Text].Value);
            i++;
            var args = new List<(string name, object value, bool output)>();
            var outVars = new List<(string param, string var, int pos)>();
            foreach (var a in SplitArgs(t, i, t.Count))
            {
                string pname = null; var expr = a;
                if (a.Count >= 3 && a[0].Kind == Tk.Var && a[1].IsOp("=")) { pname = a[0].Text; expr = a.GetRange(2, a.Count - 2); }
                bool output = expr.Count > 1 && (expr[expr.Count - 1].Is("OUTPUT") || expr[expr.Count - 1].Is("OUT"));
                if (output) expr = expr.GetRange(0, expr.Count - 1);
                object value;
                if (expr.Count == 1 && expr[0].Is("DEFAULT")) value = Default.Value;
                else if (expr.Count == 1 && expr[0].Kind == Tk.Ident && !expr[0].Quoted && !expr[0].Is("NULL")) value = expr[0].Text;   // bare word
                else value = Scalar(expr);
                if (output && expr.Count == 1 && expr[0].Kind == Tk.Var) outVars.Add((pname, expr[0].Text, args.Count));
                args.Add((pname, value, output));
            }
            var scope = CallProcedure(name, args, sink, out int ret);
            if (retVar != null && _scope.Vars.TryGetValue(retVar, out var rv)) rv.Value = (long)ret;
            if (scope != null)
                foreach (var o in outVars)
                {
                    string pn = o.param ?? scope.Vars.Keys.ElementAtOrDefault(o.pos);
                    if (pn != null && scope.Vars.TryGetValue(pn, out var pv) && _scope.Vars.TryGetValue(o.var, out var target))
                        target.Value = Coerce(target.Type, pv.Value);
                }
        }

        sealed class Default { public static readonly Default Value = new Default(); }

        Scope CallProcedure(string name, List<(string name, object value, bool output)> args, IResultSink sink, out int ret)
        {
            ret = 0;
            string n = name;
            int dot = n.LastIndexOf('.');
            string db = null;
            var parts = n.Split('.');
            if (parts.Length >= 3) db = parts[0];
            n = parts[parts.Length - 1];
            if (Builtin(n, args, sink)) return null;
            string prevDb = null;
            if (db != null && !db.Equals(CurrentDatabase, StringComparison.OrdinalIgnoreCase)) { prevDb = CurrentDatabase; Open(Server.CanonicalName(db)); }
            try
            {
                var rows = Query("SELECT source FROM __procs WHERE name = @n COLLATE NOCASE", null, null, false, ("@n", n)).rows;
                if (rows.Count == 0) throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
                var toks = Lexer.Lex((string)rows[0][0]);
                // CREATE PROC[EDURE] name [(] params [)] [WITH ...] AS body
                int i = 2;
                while (i + 1 < toks.Count && toks[i + 1].Kind == Tk.Dot) i += 2;
                i++;
                var decl = new List<(string name, string type, List<Token> def, bool output)>();
                bool paren = i < toks.Count && toks[i].Kind == Tk.LParen;
                int asAt = i;
                {
                    int d = 0;
                    for (; asAt < toks.Count; asAt++)
                    {
                        if (toks[asAt].Kind == Tk.LParen) d++;
                        else if (toks[asAt].Kind == Tk.RParen) d--;
                        else if (d == 0 && toks[asAt].Is("AS")) break;
                    }
                }
                int pEnd = asAt;
                int wAt = toks.FindIndex(i, x => x.Is("WITH"));
                if (wAt >= 0 && wAt < asAt) pEnd = wAt;
                int from = paren ? i + 1 : i, to = paren ? Translator.Match(toks, i) : pEnd;
                foreach (var p in SplitArgs(toks, from, to))
                {
                    if (p.Count == 0 || p[0].Kind != Tk.Var) continue;
                    int eq = p.FindIndex(x => x.IsOp("="));
                    bool output = p.Any(x => x.Is("OUTPUT") || x.Is("OUT"));
                    var typeToks = p.GetRange(1, (eq < 0 ? p.Count : eq) - 1).Where(x => !x.Is("OUTPUT") && !x.Is("OUT") && !x.Is("READONLY") && !x.Is("AS")).ToList();
                    var def = eq < 0 ? null : p.GetRange(eq + 1, p.Count - eq - 1).Where(x => !x.Is("OUTPUT") && !x.Is("OUT")).ToList();
                    decl.Add((p[0].Text, string.Concat(typeToks.Select(x => x.Text)).ToLowerInvariant(), def, output));
                }
                var scope = new Scope { InProc = true };
                for (int k = 0; k < decl.Count; k++)
                {
                    var dcl = decl[k];
                    object v = null; bool given = false;
                    foreach (var a in args.Select((a, idx) => (a, idx)))
                        if (a.a.name != null ? a.a.name.Equals(dcl.name, StringComparison.OrdinalIgnoreCase) : a.idx == k) { v = a.a.value; given = !(v is Default); }
                    if (!given)
                    {
                        if (dcl.def == null) throw new SqlError(201, $"Procedure or function '{n}' expects parameter '{dcl.name}', which was not supplied.");
                        v = Scalar(dcl.def);
                    }
                    scope.Vars[dcl.name] = new Variable { Type = dcl.type, Value = Coerce(dcl.type, v) };
                }
                var body = toks.GetRange(asAt + 1, toks.Count - asAt - 1);
                var saved = _scope; _scope = scope;
                try
                {
                    var p = new Parser(body);
                    foreach (var st in ParseTokens(body)) Exec(st, sink);
                }
                catch (ReturnSignal) { }
                finally { _scope = saved; DropScopeTemps(scope); }
                ret = scope.ReturnValue ?? 0;
                return scope;
            }
            finally { if (prevDb != null && Server.PathOf(prevDb) != null) Open(prevDb); }
        }

        static List<Stmt> ParseTokens(List<Token> t)
        {
            // re-emit and parse (keeps the parser single-sourced)
            var sb = new StringBuilder();
            foreach (var x in t)
            {
                sb.Append(' ');
                sb.Append(x.Kind == Tk.String ? (x.Unicode ? "N" : "") + "'" + x.Text.Replace("'", "''") + "'" :
                          x.Kind == Tk.Ident && x.Quoted ? "[" + x.Text.Replace("]", "]]") + "]" :
                          x.Kind == Tk.Hex ? "0x" + x.Text : x.Text);
            }
            return Parser.Parse(sb.ToString());
        }

        void DropScopeTemps(Scope scope)
        {
            foreach (var tt in scope.TempTables)
                try { Run("DROP TABLE IF EXISTS temp.\"" + tt.Replace("\"", "\"\"") + "\""); } catch { }
        }

        // ================= helpers over the SQLite connection

        static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";

        public SqliteCommand Command(string sql)
        {
            if (Trace) Console.Error.WriteLine("[" + Spid + "] " + sql);
            var c = _conn.CreateCommand();
            c.CommandText = sql;
            c.CommandTimeout = 0;
            return c;
        }

        public void Run(string sql)
        {
            using var c = Command(sql);
            c.ExecuteNonQuery();
        }

        long Exec(string sql, IEnumerable<string> ps)
        {
            using var c = Command(sql);
            Bind(c, ps);
            int n = c.ExecuteNonQuery();
            return n < 0 ? 0 : n;
        }

        void Bind(SqliteCommand c, IEnumerable<string> ps)
        {
            if (ps == null) return;
            foreach (var p in ps)
            {
                object v;
                if (p.StartsWith("@__g_", StringComparison.OrdinalIgnoreCase)) v = Global(p.Substring(5));
                else if (_scope.Vars.TryGetValue(p, out var var)) v = var.Value;
                else throw new SqlError(137, $"Must declare the scalar variable \"{p}\".", 15);
                c.Parameters.AddWithValue(p.ToLowerInvariant(), v ?? DBNull.Value);
            }
        }

        object Global(string name)
        {
            switch (name.ToUpperInvariant())
            {
                case "IDENTITY": return _identity;
                case "ROWCOUNT": return _rowCount;
                case "TRANCOUNT": return (long)TranCount;
                // @@ERROR is always 0 here, even right after a failed statement. On SQL Server it
                // gives the number of the last statement's error.
                case "ERROR": return (long)0;
                case "SPID": return (long)Spid;
                case "VERSION": return Server.Version;
                case "SERVERNAME": return Server.Name;
                case "SERVICENAME": return "MSSQLSERVER";
                // @@LANGUAGE, @@DATEFIRST and @@FETCH_STATUS are fixed values. SET LANGUAGE and
                // SET DATEFIRST are ignored and cursors are refused, whereas on SQL Server these
                // follow the session's settings and its last FETCH.
                case "LANGUAGE": return "us_english";
                case "DATEFIRST": return 7L;
                case "FETCH_STATUS": return -1L;
                default: throw new SqlError(137, $"Must declare the scalar variable \"@@{name}\".", 15);
            }
        }

        public (List<Column> cols, List<object[]> rows) Query(string sql, IEnumerable<string> ps = null, Dictionary<int, string> hints = null, bool browse = false, params (string, object)[] extra)
        {
            using var c = Command(sql);
            Bind(c, ps);
            foreach (var (k, v) in extra) c.Parameters.AddWithValue(k, v ?? DBNull.Value);
            using var r = c.ExecuteReader();
            int n = r.FieldCount;
            var declared = new string[n];
            var names = new string[n];
            for (int i = 0; i < n; i++)
            {
                names[i] = r.GetName(i);
                declared[i] = DeclaredType(r, i);
                if (Trace) Console.Error.WriteLine($"    col {i} {names[i]} decl={declared[i] ?? "(null)"}");
            }
            DataTable schema = null;
            if (browse) { try { schema = r.GetSchemaTable(); } catch { } }
            var rows = new List<object[]>();
            while (r.Read())
            {
                var row = new object[n];
                for (int i = 0; i < n; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                rows.Add(row);
            }
            var cols = new List<Column>();
            for (int i = 0; i < n; i++)
            {
                string decl = RealDecl(declared[i]);
                if (decl == null && hints != null && hints.TryGetValue(i, out var h)) decl = h;
                var col = decl != null ? ColumnForType(decl, names[i]) : Infer(names[i], rows, i);
                FitValues(col, rows, i);
                if (schema != null && i < schema.Rows.Count)
                {
                    var sr = schema.Rows[i];
                    var bt = sr["BaseTableName"] as string;
                    if (!string.IsNullOrEmpty(bt))
                    {
                        col.BaseTable = bt; col.BaseColumn = sr["BaseColumnName"] as string ?? names[i];
                        col.Key = sr["IsKey"] is bool k && k;
                        var idc = IdentityColumn(bt);
                        col.Identity = idc != null && idc.Equals(col.BaseColumn, StringComparison.OrdinalIgnoreCase);
                    }
                }
                cols.Add(col);
            }
            for (int k = 0; k < rows.Count; k++)
                for (int i = 0; i < n; i++) rows[k][i] = ToWire(cols[i], rows[k][i]);
            return (cols, rows);
        }

        static readonly System.Reflection.FieldInfo RecordField = typeof(SqliteDataReader).GetField("_record", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
        static System.Reflection.PropertyInfo _handleProp;

        /// <summary>The column's declared type in full (with length/precision), or null for an expression.</summary>
        static string DeclaredType(SqliteDataReader r, int i)
        {
            var rec = RecordField?.GetValue(r);
            if (rec != null)
            {
                _handleProp ??= rec.GetType().GetProperty("Handle", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance);
                if (_handleProp?.GetValue(rec) is SQLitePCL.sqlite3_stmt stmt)
                    return SQLitePCL.raw.sqlite3_column_decltype(stmt, i).utf8_to_string();
            }
            return null;
        }

        // SQLite reports the declared type of direct column references; "INTEGER" is a rowid alias (identity int).
        static string RealDecl(string d)
        {
            if (string.IsNullOrEmpty(d)) return null;
            if (d.Equals("INTEGER", StringComparison.OrdinalIgnoreCase)) return "int";
            return d;
        }

        /// <summary>
        /// An expression column with no declared type and no hint gets a type guessed from its
        /// values. Integers give int, or bigint when any value is outside the int range, reals give
        /// float and blobs give varbinary(max). Text gives datetime when every value looks like a
        /// date string and nvarchar(4000) otherwise, and a column with no non-null value is
        /// reported as int. SQL Server derives the type from the expression, so a date-looking
        /// string stays a string there.
        /// </summary>
        static Column Infer(string name, List<object[]> rows, int i)
        {
            object first = null;
            foreach (var r in rows) if (r[i] != null) { first = r[i]; break; }
            switch (first)
            {
                case long _:
                    bool big = rows.Any(r => r[i] is long l && (l > int.MaxValue || l < int.MinValue));
                    return new Column(name, big ? SqlType.BigInt : SqlType.Int);
                case double _: return new Column(name, SqlType.Float);
                case byte[] _: return new Column(name, SqlType.VarBinary, -1);
                case string s:
                    if (rows.All(r => r[i] == null || r[i] is string x && LooksLikeDateTime(x))) return new Column(name, SqlType.DateTime);
                    return new Column(name, SqlType.NVarChar, 4000);
                default: return new Column(name, SqlType.Int);
            }
        }

        static bool LooksLikeDateTime(string s) =>
            s.Length >= 19 && s.Length <= 23 && s[4] == '-' && s[7] == '-' && s[10] == ' ' && s[13] == ':' && s[16] == ':' &&
            DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out _);

        static void FitValues(Column c, List<object[]> rows, int i)
        {
            if (c.Type == SqlType.NVarChar && c.Length >= 0)
            {
                int max = 0;
                foreach (var r in rows) if (r[i] != null) max = Math.Max(max, Convert.ToString(r[i], CultureInfo.InvariantCulture).Length);
                if (max > c.Length) c.Length = max > 4000 ? -1 : 4000;
            }
            if (c.Type == SqlType.VarBinary && c.Length >= 0)
                foreach (var r in rows) if (r[i] is byte[] b && b.Length > c.Length) { c.Length = b.Length > 8000 ? -1 : 8000; }
            if (c.Type == SqlType.Int)
                foreach (var r in rows) if (r[i] is long l && (l > int.MaxValue || l < int.MinValue)) c.Type = SqlType.BigInt;
        }

        public static Column ColumnForType(string decl, string name)
        {
            string d = (decl ?? "").Trim().ToLowerInvariant().Replace(" ", "");
            string baseName = d; int len = 0; byte p = 18, s = 0;
            int par = d.IndexOf('(');
            if (par >= 0)
            {
                baseName = d.Substring(0, par);
                var args = d.Substring(par + 1).TrimEnd(')').Split(',');
                if (args[0] == "max" || args[0] == "-1") len = -1;
                else { int.TryParse(args[0], out len); byte.TryParse(args[0], out p); }
                if (args.Length > 1) byte.TryParse(args[1], out s);
            }
            switch (baseName)
            {
                case "int": case "integer": return new Column(name, SqlType.Int);
                case "bigint": return new Column(name, SqlType.BigInt);
                case "smallint": return new Column(name, SqlType.SmallInt);
                case "tinyint": return new Column(name, SqlType.TinyInt);
                case "bit": return new Column(name, SqlType.Bit);
                case "float": case "double": case "doubleprecision": return new Column(name, SqlType.Float);
                case "real": return new Column(name, SqlType.Real);
                case "decimal": case "numeric": return new Column(name, SqlType.Decimal) { Precision = par >= 0 ? p : (byte)18, Scale = s };
                case "money": case "smallmoney": return new Column(name, SqlType.Money);
                // date, datetime2, datetimeoffset and smalldatetime all become one datetime type
                // here. Through Coerce, a date variable keeps a time part, a datetime2 value is
                // rounded to 1/300 second and no offset is kept, whereas SQL Server keeps each
                // type apart. time is handed out as text.
                case "datetime": case "smalldatetime": case "date": case "datetime2": case "datetimeoffset": return new Column(name, SqlType.DateTime);
                case "uniqueidentifier": return new Column(name, SqlType.Guid);
                case "char": case "varchar": case "nchar": case "nvarchar": case "sysname":
                    return new Column(name, SqlType.NVarChar, par >= 0 ? len : (baseName == "sysname" ? 128 : 4000));
                case "text": case "ntext": case "xml": case "time": return new Column(name, SqlType.NVarChar, -1);
                case "binary": case "varbinary": return new Column(name, SqlType.VarBinary, par >= 0 ? len : 8000);
                case "image": case "timestamp": case "rowversion": case "blob": return new Column(name, SqlType.VarBinary, -1);
                default: return new Column(name, SqlType.NVarChar, 4000);
            }
        }

        static readonly string[] DateFormats = { "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.ff", "yyyy-MM-dd HH:mm:ss.f",
            "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss.fffffff" };

        public static DateTime? ParseDate(object v)
        {
            switch (v)
            {
                case null: return null;
                case DBNull _: return null;
                case DateTime d: return d;
                case long l: return new DateTime(1900, 1, 1).AddDays(l);
                case double x: return new DateTime(1900, 1, 1).AddDays(x);
                case string s:
                    s = s.Trim();
                    if (DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out var r)) return r;
                    if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out r)) return r;
                    if (DateTime.TryParse(s, new CultureInfo("en-US"), DateTimeStyles.None, out r)) return r;
                    return null;
            }
            return null;
        }

        // A datetime keeps 1/300 of a second, as on the wire: the value stored is the value a client reads back and compares.
        public static string DateText(DateTime d) =>
            d.Date.AddMilliseconds(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3) / 0.3).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);

        object ToWire(Column c, object v)
        {
            if (v == null || v is DBNull) return null;
            try
            {
                switch (c.Type)
                {
                    case SqlType.Int: case SqlType.BigInt: case SqlType.SmallInt: case SqlType.TinyInt:
                        // As SQL Server converts text to int: a blank string is 0 (e.g. '' in one arm of a UNION whose column is int).
                        if (v is string s0) return s0.Trim() == "" ? 0L : long.Parse(s0.Trim(), CultureInfo.InvariantCulture);
                        if (v is double d0) return (long)d0;
                        return Convert.ToInt64(v);
                    case SqlType.Bit:
                        if (v is string sb) return sb == "1" || sb.Equals("true", StringComparison.OrdinalIgnoreCase);
                        return Convert.ToDouble(v) != 0;
                    case SqlType.Float: case SqlType.Real: return Convert.ToDouble(v, CultureInfo.InvariantCulture);
                    case SqlType.Decimal: case SqlType.Money:
                        return v is string sd ? decimal.Parse(sd, NumberStyles.Float, CultureInfo.InvariantCulture) : Convert.ToDecimal(v, CultureInfo.InvariantCulture);
                    case SqlType.DateTime: return ParseDate(v) ?? throw new FormatException();
                    case SqlType.Guid:
                        if (v is byte[] g && g.Length == 16) return new Guid(g);
                        return Guid.Parse(Convert.ToString(v, CultureInfo.InvariantCulture));
                    case SqlType.NVarChar:
                        if (v is byte[] bytes) return Encoding.Latin1.GetString(bytes);
                        if (v is double dd) return dd.ToString("R", CultureInfo.InvariantCulture);
                        return Convert.ToString(v, CultureInfo.InvariantCulture);
                    case SqlType.VarBinary:
                        if (v is string st) return Encoding.Latin1.GetBytes(st);
                        if (v is long lb) return BitConverter.GetBytes(lb);
                        return (byte[])v;
                }
            }
            catch (Exception e) when (!(e is SqlError))
            {
                string tn = c.Type.ToString().ToLowerInvariant();
                throw new SqlError(245, $"Conversion failed when converting the value '{v}' to data type {tn}.");
            }
            return v;
        }

        /// <summary>A value as SQLite keeps it: dates as text, GUIDs as upper-case text, booleans as 0/1.</summary>
        public static object ToStorage(object v)
        {
            switch (v)
            {
                case null: return DBNull.Value;
                case DBNull _: return v;
                case Default _: return v;
                case DateTime d: return DateText(d);
                case Guid g: return g.ToString("D").ToUpperInvariant();
                case bool b: return b ? 1L : 0L;
                // decimal and money values are kept as double, and Coerce does the same for
                // variables of those types. Digits beyond double precision are lost, where SQL
                // Server's decimal is exact up to 38 digits.
                case decimal m: return (double)m;
                case float f: return (double)f;
                case int i: return (long)i;
                case short sh: return (long)sh;
                case byte by: return (long)by;
                default: return v;
            }
        }

        static object FromStorage(Variable v) => v.Value is DBNull ? null : v.Value;

        /// <summary>Converts a value to a declared T-SQL variable type, as SET/DECLARE do.</summary>
        public static object Coerce(string type, object v)
        {
            v = ToStorage(v);
            if (v is DBNull || type == null) return v;
            var c = ColumnForType(type, "");
            try
            {
                switch (c.Type)
                {
                    case SqlType.Int: case SqlType.BigInt: case SqlType.SmallInt: case SqlType.TinyInt:
                        if (v is string s) return long.Parse(s.Trim(), CultureInfo.InvariantCulture);
                        return Convert.ToInt64(v is double d ? Math.Truncate(d) : v);
                    case SqlType.Bit:
                        if (v is string sb) return sb == "1" || sb.Equals("true", StringComparison.OrdinalIgnoreCase) ? 1L : 0L;
                        return Convert.ToDouble(v) != 0 ? 1L : 0L;
                    case SqlType.Float: case SqlType.Real: case SqlType.Decimal: case SqlType.Money:
                        return Convert.ToDouble(v, CultureInfo.InvariantCulture);
                    case SqlType.DateTime: return DateText(ParseDate(v) ?? throw new FormatException());
                    case SqlType.Guid: return Guid.Parse(Convert.ToString(v)).ToString("D").ToUpperInvariant();
                    case SqlType.NVarChar:
                        if (v is byte[]) return v;
                        string str = v is double dbl ? dbl.ToString(CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
                        if (c.Length > 0 && str.Length > c.Length) str = str.Substring(0, c.Length);
                        return str;
                    default: return v;
                }
            }
            catch (Exception e) when (!(e is SqlError))
            {
                throw new SqlError(245, $"Conversion failed when converting the value '{v}' to data type {type}.");
            }
        }

        public static string Quote(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";

        public List<(string name, string type, bool identity, bool pk, bool notnull, string dflt)> TableInfo(string table)
        {
            var r = new List<(string, string, bool, bool, bool, string)>();
            string idc = IdentityColumn(table);
            foreach (var row in Query($"SELECT name, type, pk, \"notnull\", dflt_value FROM pragma_table_info({Lit(table)})").rows)
            {
                string n = (string)row[0];
                r.Add((n, (string)row[1], idc != null && idc.Equals(n, StringComparison.OrdinalIgnoreCase), Convert.ToInt64(row[2]) > 0, Convert.ToInt64(row[3]) != 0, row[4] as string));
            }
            if (r.Count == 0) throw new SqlError(208, $"Invalid object name '{table}'.");
            return r;
        }

        readonly Dictionary<string, (string db, long version, Dictionary<string, HashSet<string>> cols)> _typedColumns =
            new Dictionary<string, (string, long, Dictionary<string, HashSet<string>>)>();

        /// <summary>The columns of the given declared type ('bit', 'datetime'), by table.</summary>
        public Dictionary<string, HashSet<string>> ColumnsOfType(string type)
        {
            long version = Convert.ToInt64(Query("PRAGMA schema_version").rows[0][0]);
            if (_typedColumns.TryGetValue(type, out var known) && known.db == CurrentDatabase && known.version == version) return known.cols;
            var r = new Dictionary<string, HashSet<string>>(StringComparer.OrdinalIgnoreCase);
            foreach (var row in Query("SELECT m.name, p.name FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table' AND lower(p.type) = " + Lit(type)).rows)
            {
                if (!r.TryGetValue((string)row[0], out var set)) r[(string)row[0]] = set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                set.Add((string)row[1]);
            }
            _typedColumns[type] = (CurrentDatabase, version, r);
            return r;
        }

        public static string Lit(string s) => "'" + (s ?? "").Replace("'", "''") + "'";

        public string IdentityColumn(string table)
        {
            try
            {
                var rows = Query("SELECT col FROM __identity WHERE tbl = @t COLLATE NOCASE", null, null, false, ("@t", table)).rows;
                if (rows.Count > 0) return (string)rows[0][0];
                if (table.StartsWith("#") || table.StartsWith("@"))
                {
                    rows = Query("SELECT col FROM temp.__identity WHERE tbl = @t COLLATE NOCASE", null, null, false, ("@t", table)).rows;
                    if (rows.Count > 0) return (string)rows[0][0];
                }
            }
            catch (SqliteException) { }
            return null;
        }

        public bool IsAlias(string name) => false;

        /// <summary>A table of another database (db.dbo.table): attached under its own name.</summary>
        public string SchemaForDatabase(string db)
        {
            if (db.Equals(CurrentDatabase, StringComparison.OrdinalIgnoreCase)) return null;
            string canon = Server.CanonicalName(db);
            string path = Server.PathOf(db) ?? throw new SqlError(208, $"Invalid object name '{db}'.");
            if (!_attached.ContainsKey(canon))
            {
                using var c = Command($"ATTACH DATABASE {Lit(path)} AS {Quote(canon)}");
                c.ExecuteNonQuery();
                _attached[canon] = path;
            }
            return canon;
        }

        SqlError MapError(SqliteException e)
        {
            string m = e.Message;
            int at = m.IndexOf("'", StringComparison.Ordinal);
            string detail = m.StartsWith("SQLite Error") && at > 0 ? m.Substring(at + 1).TrimEnd('.', '\'') : m;
            if (detail.StartsWith("no such table: ")) { string n = detail.Substring(15); if (n.StartsWith("main.")) n = n.Substring(5); return new SqlError(208, $"Invalid object name '{n}'."); }
            if (detail.StartsWith("no such column: ")) return new SqlError(207, $"Invalid column name '{detail.Substring(16)}'.");
            // Every UNIQUE failure, including one from a unique index, becomes 2627 with SQLite's
            // text in place of the constraint name. SQL Server gives 2601 for a unique index and
            // names the constraint or index.
            if (detail.StartsWith("UNIQUE constraint failed") || detail.Contains("PRIMARY KEY")) return new SqlError(2627, $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key. ({detail})", 14);
            if (detail.StartsWith("NOT NULL constraint failed: ")) return new SqlError(515, $"Cannot insert the value NULL into column '{detail.Substring(28)}'; column does not allow nulls. INSERT fails.");
            if (detail.StartsWith("ambiguous column name: ")) return new SqlError(209, $"Ambiguous column name '{detail.Substring(23)}'.");
            if (detail.Contains("syntax error")) return new SqlError(102, "Incorrect syntax: " + detail, 15);
            if (detail.StartsWith("table") && detail.Contains("already exists")) return new SqlError(2714, $"There is already an object named {detail.Substring(6).Replace(" already exists", "")} in the database.");
            if (detail.Contains("database is locked")) return new SqlError(1222, "Lock request time out period exceeded.");
            return new SqlError(50000, detail);
        }
    }
}
