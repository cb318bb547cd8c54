// Stand-in for Microsoft SQL Server: turns the T-SQL of one statement into SQLite SQL
// (names, N'' strings, TOP, string +, ISNULL/CONVERT/DATEADD..., temp tables, table hints, COLLATE).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Rewrites a cloned token list in fixed passes (pivots, names, nested joins, date literals,
    /// bit and datetime conversions, functions, TOP, then + chains), and Emit joins the result into
    /// SQLite text. Each pass returns a new or edited list for the next one. Pivots, Converted and
    /// name resolution ask the Session for columns, virtual tables and schemas, and ParamsUsed
    /// collects the variables the text refers to.
    /// </summary>
    public sealed class Translator
    {
        // Words that end an operand chain of "+" (SQL keywords); NULL and the like are operands.
        static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT","FROM","WHERE","AND","OR","NOT","WHEN","THEN","ELSE","END","AS","ON","IN","IS","LIKE","BETWEEN","CASE",
            "ORDER","GROUP","BY","HAVING","SET","VALUES","INTO","JOIN","INNER","LEFT","RIGHT","OUTER","CROSS","FULL","UNION",
            "ALL","DISTINCT","TOP","ESCAPE","COLLATE","DESC","ASC","EXISTS","INSERT","UPDATE","DELETE","LIMIT","OFFSET",
            "EXCEPT","INTERSECT","WITH","RETURN","PRINT","IF","WHILE","DECLARE","EXEC","EXECUTE","OUTPUT","OUT","DEFAULT"
        };

        // Identifiers SQLite reserves but T-SQL lets stand bare.
        static readonly HashSet<string> SqliteReserved = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "limit","offset","glob","regexp","notnull","abort","indexed","autoincrement","temp","vacuum","pragma","raise",
            "instead","attach","detach","analyze","conflict","fail","ignore","query","plan","explain","virtual","without",
            "window","filter","range","rows","groups","others","exclude","ties","do","nothing","returning","materialized",
            "generated","always","first","last","nulls","isnull","action","after","before","deferred","immediate","exclusive",
            "initially","reindex","rename","row","current","each"
        };

        static readonly Dictionary<string, string> DateParts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["year"]="year",["yy"]="year",["yyyy"]="year",["quarter"]="quarter",["qq"]="quarter",["q"]="quarter",
            ["month"]="month",["mm"]="month",["m"]="month",["dayofyear"]="dayofyear",["dy"]="dayofyear",["y"]="dayofyear",
            ["day"]="day",["dd"]="day",["d"]="day",["week"]="week",["wk"]="week",["ww"]="week",["weekday"]="weekday",["dw"]="weekday",
            ["hour"]="hour",["hh"]="hour",["minute"]="minute",["mi"]="minute",["n"]="minute",["second"]="second",["ss"]="second",
            ["s"]="second",["millisecond"]="millisecond",["ms"]="millisecond"
        };

        readonly Session _s;
        public readonly HashSet<string> ParamsUsed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        public Translator(Session s) { _s = s; }

        /// <summary>Translates a statement (or an expression) to SQLite text.</summary>
        public string Translate(List<Token> input)
        {
            var t = input.Select(x => x.Clone()).ToList();
            t = Pivots(t);
            t = Names(t);
            t = NestedJoins(t);
            t = DateLiterals(t);
            t = Converted(t, "bit", "= <> !=");
            t = Converted(t, "datetime", "= <> != < > <= >=");
            t = Functions(t);
            t = Top(t);
            t = Adds(t);
            return Emit(t);
        }

        // ---------- (subquery) AS a PIVOT (agg(value) FOR key IN ([k1], ...)) AS p: SQLite has no PIVOT, so it becomes
        // (SELECT a.c..., agg(CASE WHEN key = k1 THEN value END) AS [k1], ... FROM (subquery) AS a GROUP BY a.c...) AS p,
        // grouped by every column of the subquery but the key and the value (the columns are read from the subquery).
        List<Token> Pivots(List<Token> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("PIVOT") || i < 2 || t[i + 1].Kind != Tk.LParen) continue;
                int aliasAt = i - 1, close = t[i - 2].Is("AS") ? i - 3 : i - 2;
                // Only a PIVOT over a parenthesized subquery is rewritten; a PIVOT straight over a
                // table name is left as it stands, unlike SQL Server, which accepts both.
                if (close < 0 || t[close].Kind != Tk.RParen) continue;
                int open = close;
                for (int depth = 0; open >= 0; open--)
                {
                    if (t[open].Kind == Tk.RParen) depth++;
                    else if (t[open].Kind == Tk.LParen && --depth == 0) break;
                }
                int spec = i + 1, specEnd = Match(t, spec);
                // agg ( value ) FOR key IN ( keys )
                var agg = t[spec + 1];
                int valueEnd = Match(t, spec + 2);
                var value = t.GetRange(spec + 3, valueEnd - spec - 3);
                var key = t[valueEnd + 2];
                var keys = Items(t, valueEnd + 5, Match(t, valueEnd + 4)).Select(r => t[r.start]).ToList();
                var sub = t.GetRange(open + 1, close - open - 1);
                var alias = t[aliasAt];
                var columns = new List<string>();
                using (var c = _s.Command("SELECT * FROM (" + new Translator(_s).Translate(sub) + ") LIMIT 0"))
                using (var r = c.ExecuteReader())
                    for (int k = 0; k < r.FieldCount; k++) columns.Add(r.GetName(k));
                string valueName = value.Last().Text;
                var grouped = columns.Where(n => !n.Equals(key.Text, StringComparison.OrdinalIgnoreCase) && !n.Equals(valueName, StringComparison.OrdinalIgnoreCase)).ToList();
                var r2 = new List<Token> { new Token(Tk.LParen, "("), Token.Id("SELECT") };
                foreach (var n in grouped) r2.AddRange(new[] { alias.Clone(), new Token(Tk.Dot, "."), Token.Id(n, true), new Token(Tk.Comma, ",") });
                foreach (var k in keys)
                {
                    bool number = double.TryParse(k.Text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out _);
                    r2.AddRange(new[] { agg.Clone(), new Token(Tk.LParen, "("), Token.Id("CASE"), Token.Id("WHEN"), alias.Clone(), new Token(Tk.Dot, "."), key.Clone(), Token.Op("="),
                        number ? new Token(Tk.Number, k.Text) : Token.Str(k.Text), Token.Id("THEN"), alias.Clone(), new Token(Tk.Dot, "."), Token.Id(valueName, true), Token.Id("END"),
                        new Token(Tk.RParen, ")"), Token.Id("AS"), Token.Id(k.Text, true), new Token(Tk.Comma, ",") });
                }
                r2.RemoveAt(r2.Count - 1);
                r2.Add(Token.Id("FROM"));
                r2.AddRange(t.GetRange(open, close - open + 1));
                r2.AddRange(new[] { Token.Id("AS"), alias.Clone() });
                if (grouped.Count > 0)
                {
                    r2.AddRange(new[] { Token.Id("GROUP"), Token.Id("BY") });
                    foreach (var n in grouped) r2.AddRange(new[] { alias.Clone(), new Token(Tk.Dot, "."), Token.Id(n, true), new Token(Tk.Comma, ",") });
                    r2.RemoveAt(r2.Count - 1);
                }
                r2.Add(new Token(Tk.RParen, ")"));
                t.RemoveRange(open, specEnd - open + 1);
                t.InsertRange(open, r2);
                i = open + r2.Count - 1;
            }
            return t;
        }

        public List<Token> TranslateNames(List<Token> t) => Names(t.Select(x => x.Clone()).ToList());

        // ---------- names: dbo., db.dbo.x, sys.x, INFORMATION_SCHEMA.x, #temp, table hints, COLLATE
        List<Token> Names(List<Token> t)
        {
            var r = new List<Token>();
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                // table hints: WITH (NOLOCK ...) or (NOLOCK)
                if (x.Kind == Tk.LParen && i + 1 < t.Count && IsHint(t[i + 1]))
                {
                    // Table hints are dropped together with their parentheses and a preceding
                    // WITH, so NOLOCK, UPDLOCK, INDEX and the rest have no effect here, unlike SQL
                    // Server.
                    int j = i; while (j < t.Count && t[j].Kind != Tk.RParen) j++;
                    if (r.Count > 0 && r[r.Count - 1].Is("WITH")) r.RemoveAt(r.Count - 1);
                    i = j; continue;
                }
                if (x.Is("COLLATE") && i + 1 < t.Count)
                {
                    string c = t[i + 1].Text.ToUpperInvariant();
                    // Every collation becomes BINARY (names with _CS or _BIN) or NOCASE, so
                    // accent, width and kana sensitivity are lost, and SQLite's NOCASE folds only
                    // ASCII letters, unlike case-insensitive SQL Server collations.
                    r.Add(x); r.Add(new Token(Tk.Ident, c.Contains("_CS") || c.Contains("_BIN") ? "BINARY" : "NOCASE") { Raw = true });
                    i++; continue;
                }
                if (x.Kind == Tk.Ident && i + 1 < t.Count && t[i + 1].Kind == Tk.Dot)
                {
                    // collect a dotted name a.b.c (with empty parts for a..b)
                    var parts = new List<Token> { x };
                    int j = i + 1;
                    while (j < t.Count && t[j].Kind == Tk.Dot)
                    {
                        if (j + 1 < t.Count && t[j + 1].Kind == Tk.Ident) { parts.Add(t[j + 1]); j += 2; }
                        else if (j + 1 < t.Count && t[j + 1].Kind == Tk.Dot) { parts.Add(null); j += 1; }
                        else if (j + 1 < t.Count && t[j + 1].IsOp("*")) { parts.Add(t[j + 1]); j += 2; }
                        else break;
                    }
                    r.AddRange(ResolveDotted(parts));
                    i = j - 1; continue;
                }
                if (x.Kind == Tk.Ident && !x.Quoted && x.Text.StartsWith("#")) { x.Quoted = true; }
                else if (x.Kind == Tk.Ident && x.Quoted && x.Text.StartsWith("#")) { }
                r.Add(x);
            }
            return r;
        }

        static bool IsHint(Token t) => t.Kind == Tk.Ident && !t.Quoted && (t.Is("NOLOCK") || t.Is("ROWLOCK") || t.Is("UPDLOCK") ||
            t.Is("HOLDLOCK") || t.Is("READPAST") || t.Is("TABLOCK") || t.Is("TABLOCKX") || t.Is("PAGLOCK") || t.Is("READUNCOMMITTED") ||
            t.Is("READCOMMITTED") || t.Is("XLOCK") || t.Is("NOWAIT") || t.Is("SERIALIZABLE") || t.Is("REPEATABLEREAD") || t.Is("INDEX"));

        IEnumerable<Token> ResolveDotted(List<Token> parts)
        {
            // sys.x, INFORMATION_SCHEMA.x, master.dbo.sysdatabases
            string Norm(Token p) => p == null ? "" : p.Text;
            var names = parts.Select(Norm).ToList();
            int n = names.Count;
            // find a virtual catalog view
            for (int k = 0; k < n - 1; k++)
            {
                if (names[k].Equals("sys", StringComparison.OrdinalIgnoreCase) || names[k].Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase))
                {
                    string v = _s.VirtualTable(names[k] + "." + names[k + 1]);
                    if (v != null)
                    {
                        var res = new List<Token> { Token.Id(v, true) };
                        for (int m = k + 2; m < n; m++) { res.Add(new Token(Tk.Dot, ".")); res.Add(parts[m]); }
                        return res;
                    }
                }
            }
            if (n >= 2 && names[n - 1].Equals("sysdatabases", StringComparison.OrdinalIgnoreCase) || n >= 2 && names[n - 1].Equals("sysobjects", StringComparison.OrdinalIgnoreCase))
            {
                string v = _s.VirtualTable(names[n - 1]);
                if (v != null) return new[] { Token.Id(v, true) };
            }
            // strip schema "dbo" and the database part
            var outParts = new List<Token>();
            int start = 0;
            if (n >= 3 && (names[1] == "" || names[1].Equals("dbo", StringComparison.OrdinalIgnoreCase)) && parts[n - 1] != null && !_s.IsAlias(names[0]))
            {
                // db.dbo.table[.col] or db..table
                string schema = _s.SchemaForDatabase(names[0]);
                if (schema != null) outParts.Add(Token.Id(schema, true));
                start = 2;
            }
            else if (n >= 2 && names[0].Equals("dbo", StringComparison.OrdinalIgnoreCase)) start = 1;
            for (int m = start; m < n; m++)
            {
                if (m == start + 1 && start == 0 && n >= 3 && names[m].Equals("dbo", StringComparison.OrdinalIgnoreCase)) continue;
                outParts.Add(parts[m]);
            }
            var list = new List<Token>();
            for (int m = 0; m < outParts.Count; m++)
            {
                if (m > 0) list.Add(new Token(Tk.Dot, "."));
                var p = outParts[m];
                if (p.Kind == Tk.Ident && p.Text.StartsWith("#")) p.Quoted = true;
                list.Add(p);
            }
            return list;
        }

        // ---------- col = '06/01/2024 08:00:00': SQL Server turns a date text compared with a datetime column into a
        // datetime. Datetimes are kept here as text (yyyy-MM-dd HH:mm:ss with or without .fff), so a column compared with
        // a literal that reads as a date and time (or a bare yyyy-MM-dd) is compared through strftime, with the literal
        // written in the same form: strftime('%Y-%m-%d %H:%M:%f', col) = '2024-06-01 08:00:00.000'.
        static readonly string[] ComparedDateFormats = { "MM/dd/yyyy HH:mm:ss", "M/d/yyyy h:mm:ss tt", "M/d/yyyy H:mm:ss",
            "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-dd" };
        static List<Token> DateLiterals(List<Token> t)
        {
            for (int i = 2; i < t.Count; i++)
            {
                if (t[i].Kind != Tk.String || t[i - 1].Kind != Tk.Op || !"= <> != < > <= >=".Split(' ').Contains(t[i - 1].Text)) continue;
                // Only a literal in one of ComparedDateFormats, on the right of a column, is
                // turned into a date; SQL Server also converts other date strings and literals on
                // the left, and reads month and day order from the session's DATEFORMAT and
                // language.
                if (!DateTime.TryParseExact(t[i].Text.Trim(), ComparedDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d)) continue;
                // the column before the operator: name or qualified name
                int start = i - 2;
                if (t[start].Kind != Tk.Ident || Keywords.Contains(t[start].Text) && !t[start].Quoted) continue;
                while (start >= 2 && t[start - 1].Kind == Tk.Dot && t[start - 2].Kind == Tk.Ident) start -= 2;
                t[i].Text = d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
                t.Insert(i - 1, new Token(Tk.RParen, ")"));
                t.InsertRange(start, new[] { new Token(Tk.Ident, "strftime") { Raw = true }, new Token(Tk.LParen, "("), Token.Str("%Y-%m-%d %H:%M:%f"), new Token(Tk.Comma, ",") });
                i += 5;
            }
            return t;
        }

        // ---------- A JOIN B JOIN C ON c1 ON c2: T-SQL pairs each ON with the nearest open JOIN, so a JOIN whose
        // operand holds joins of its own is a nested join; SQLite takes it only in parentheses: A JOIN (B JOIN C ON c1) ON c2.
        static List<Token> NestedJoins(List<Token> t)
        {
            var open = new List<Stack<(int start, bool nested)>> { new Stack<(int, bool)>() };
            var inserts = new List<(int at, Token tok)>();
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                var joins = open[open.Count - 1];
                if (x.Kind == Tk.LParen) { open.Add(new Stack<(int, bool)>()); continue; }
                if (x.Kind == Tk.RParen) { if (open.Count > 1) open.RemoveAt(open.Count - 1); continue; }
                if (x.Is("JOIN") || x.Is("APPLY"))
                {
                    if (joins.Count > 0) { var top = joins.Pop(); joins.Push((top.start, true)); }
                    if (!(i > 0 && t[i - 1].Is("CROSS")) && !x.Is("APPLY")) joins.Push((i + 1, false));
                    continue;
                }
                if (x.Is("ON") && joins.Count > 0)
                {
                    var j = joins.Pop();
                    if (j.nested) { inserts.Add((j.start, new Token(Tk.LParen, "("))); inserts.Add((i, new Token(Tk.RParen, ")"))); }
                }
            }
            if (inserts.Count == 0) return t;
            foreach (var (at, tok) in inserts.OrderByDescending(p => p.at)) t.Insert(at, tok);
            return t;
        }

        // ---------- a string or parameter set into or compared with a bit column ('True', 'False', '1') or a datetime column
        // ('20240601 08:00:00'): SQL Server converts it to the column's type; SQLite would keep or compare the text.
        List<Token> Converted(List<Token> t, string type, string operators)
        {
            if (!t.Any(x => x.Kind == Tk.String || x.Kind == Tk.Var)) return t;
            var tables = _s.ColumnsOfType(type);
            var typed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var x in t) if (x.Kind == Tk.Ident && tables.TryGetValue(x.Text, out var c)) typed.UnionWith(c);
            if (typed.Count == 0) return t;
            bool IsTyped(int k) => k >= 0 && k < t.Count && t[k].Kind == Tk.Ident && typed.Contains(t[k].Text) && !(k + 1 < t.Count && t[k + 1].Kind == Tk.Dot);
            bool Arith(int k) => k >= 0 && k < t.Count && (t[k].Kind == Tk.Dot || t[k].Kind == Tk.Op && "+-*/%&|^".Contains(t[k].Text));
            bool IsValue(int k) => k >= 0 && k < t.Count && (t[k].Kind == Tk.String || t[k].Kind == Tk.Var && !t[k].Text.StartsWith("@@")) && !Arith(k - 1) && !Arith(k + 1);
            var wrap = new HashSet<int>();
            for (int i = 1; i + 1 < t.Count; i++)
            {
                if (t[i].Kind != Tk.Op || !operators.Split(' ').Contains(t[i].Text)) continue;
                if (IsTyped(i - 1) && IsValue(i + 1)) wrap.Add(i + 1);
                else if (IsTyped(i + 1) && IsValue(i - 1)) wrap.Add(i - 1);
            }
            // INSERT INTO t (c1, ...) VALUES (v1, ...), (...)
            int open = t.Count > 0 && t[0].Is("INSERT") ? t.FindIndex(x => x.Kind == Tk.LParen) : -1;
            if (open > 0 && tables.TryGetValue(t[open - 1].Text, out var tableTyped))
            {
                int close = Match(t, open);
                var cols = Items(t, open + 1, close).Select(a => t[a.end - 1].Text).ToList();
                for (int k = close + 1; k < t.Count && t[close + 1].Is("VALUES"); k++)
                {
                    if (t[k].Kind != Tk.LParen) continue;
                    int end = Match(t, k);
                    var vals = Items(t, k + 1, end);
                    for (int v = 0; v < vals.Count && v < cols.Count; v++)
                        if (tableTyped.Contains(cols[v]) && vals[v].end - vals[v].start == 1 && (t[vals[v].start].Kind == Tk.String || t[vals[v].start].Kind == Tk.Var)) wrap.Add(vals[v].start);
                    k = end;
                }
            }
            foreach (int k in wrap.OrderByDescending(k => k))
            {
                t.Insert(k + 1, new Token(Tk.RParen, ")"));
                t.InsertRange(k, new[] { Token.Id("__convert"), new Token(Tk.LParen, "("), Token.Str(type), new Token(Tk.Comma, ",") });
            }
            return t;
        }

        // the comma-separated items between two positions, each as [start, end)
        static List<(int start, int end)> Items(List<Token> t, int from, int to)
        {
            var r = new List<(int, int)>();
            int s = from, depth = 0;
            for (int i = from; i < to; i++)
            {
                if (t[i].Kind == Tk.LParen) depth++;
                else if (t[i].Kind == Tk.RParen) depth--;
                else if (t[i].Kind == Tk.Comma && depth == 0) { r.Add((s, i)); s = i + 1; }
            }
            if (to > s) r.Add((s, to));
            return r;
        }

        // ---------- functions
        List<Token> Functions(List<Token> t)
        {
            var r = new List<Token>();
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                bool call = i + 1 < t.Count && t[i + 1].Kind == Tk.LParen && x.Kind == Tk.Ident && !x.Quoted;
                if (x.Kind == Tk.Var && x.Text.StartsWith("@@"))
                {
                    string g = x.Text.Substring(2).ToUpperInvariant();
                    r.Add(new Token(Tk.Var, "@__g_" + g.ToLowerInvariant()));
                    ParamsUsed.Add("@__g_" + g);
                    continue;
                }
                if (x.Kind == Tk.Var)
                {
                    string tv = _s.TableVar(x.Text);
                    if (tv != null) { r.Add(Token.Id(tv, true)); continue; }
                    ParamsUsed.Add(x.Text); r.Add(new Token(Tk.Var, x.Text.ToLowerInvariant())); continue;
                }
                if (x.Kind == Tk.Ident && !x.Quoted && (x.Is("CURRENT_TIMESTAMP")))
                {
                    r.Add(Token.Id("GETDATE")); r.Add(new Token(Tk.LParen, "(")); r.Add(new Token(Tk.RParen, ")")); continue;
                }
                if (x.Kind == Tk.Ident && !x.Quoted && (x.Is("SYSTEM_USER") || x.Is("CURRENT_USER") || x.Is("SESSION_USER")) && !call)
                {
                    // CURRENT_USER and SESSION_USER give the login name here, just as SYSTEM_USER
                    // does; SQL Server gives the database user for those two, such as dbo for the
                    // database owner.
                    r.Add(Token.Str(_s.User)); continue;
                }
                if (!call) { r.Add(x); continue; }
                string u = x.Text.ToUpperInvariant();
                int close = Match(t, i + 1);
                switch (u)
                {
                    case "ISNULL": r.Add(Token.Id("ifnull")); continue;
                    case "LEFT": r.Add(Token.Id("__left")); continue;
                    case "RIGHT": r.Add(Token.Id("__right")); continue;
                    case "SCOPE_IDENTITY":
                        // SCOPE_IDENTITY reads the same value that @@IDENTITY becomes above, so an
                        // identity made in another scope, such as a trigger, is not kept apart as
                        // SQL Server keeps it.
                        r.Add(new Token(Tk.Var, "@__g_identity")); ParamsUsed.Add("@__g_IDENTITY"); i = close; continue;
                    case "DATEADD": case "DATEDIFF": case "DATEPART": case "DATENAME": case "DATEDIFF_BIG":
                        {
                            r.Add(Token.Id(u == "DATEDIFF_BIG" ? "DATEDIFF" : u)); r.Add(t[i + 1]);
                            var part = t[i + 2];
                            r.Add(Token.Str(DateParts.TryGetValue(part.Text, out var dp) ? dp : part.Text));
                            i += 2; continue;
                        }
                    case "CONVERT": case "TRY_CONVERT":
                        {
                            // CONVERT(type, expr [, style]) -> __convert('type', expr, style)
                            int j = i + 2; var type = new StringBuilder();
                            int depth = 0;
                            while (j < close && !(depth == 0 && t[j].Kind == Tk.Comma))
                            {
                                if (t[j].Kind == Tk.LParen) depth++;
                                if (t[j].Kind == Tk.RParen) depth--;
                                type.Append(t[j].Text); j++;
                            }
                            r.Add(Token.Id("__convert")); r.Add(new Token(Tk.LParen, "("));
                            r.Add(Token.Str(type.ToString().ToLowerInvariant()));
                            var inner = Functions(t.GetRange(j, close - j));
                            r.AddRange(inner); r.Add(new Token(Tk.RParen, ")"));
                            i = close; continue;
                        }
                    case "CAST": case "TRY_CAST":
                        {
                            // CAST(expr AS type) -> __convert('type', expr)
                            int asAt = -1, depth = 0;
                            for (int j = i + 2; j < close; j++)
                            {
                                if (t[j].Kind == Tk.LParen) depth++;
                                else if (t[j].Kind == Tk.RParen) depth--;
                                else if (depth == 0 && t[j].Is("AS")) asAt = j;
                            }
                            if (asAt < 0) { r.Add(x); continue; }
                            var type = string.Concat(t.GetRange(asAt + 1, close - asAt - 1).Select(k => k.Text)).ToLowerInvariant();
                            r.Add(Token.Id("__convert")); r.Add(new Token(Tk.LParen, "(")); r.Add(Token.Str(type)); r.Add(new Token(Tk.Comma, ","));
                            r.AddRange(Functions(t.GetRange(i + 2, asAt - i - 2)));
                            r.Add(new Token(Tk.RParen, ")"));
                            i = close; continue;
                        }
                    case "OBJECTPROPERTY": case "OBJECT_ID": case "DB_ID": case "DB_NAME": case "SERVERPROPERTY": case "IDENT_CURRENT":
                    case "COL_LENGTH": case "USER_NAME": case "SUSER_SNAME": case "SUSER_NAME": case "HOST_NAME": case "DATABASEPROPERTYEX":
                    case "IS_MEMBER": case "IS_SRVROLEMEMBER": case "HAS_DBACCESS": case "OBJECT_NAME": case "APP_NAME":
                        r.Add(Token.Id("__" + u.ToLowerInvariant())); continue;
                }
                r.Add(x);
            }
            return r;
        }

        public static int Match(List<Token> t, int open)
        {
            int depth = 0;
            for (int j = open; j < t.Count; j++)
            {
                if (t[j].Kind == Tk.LParen) depth++;
                else if (t[j].Kind == Tk.RParen && --depth == 0) return j;
            }
            throw new SqlError(102, "Incorrect syntax near '('.");
        }

        // ---------- TOP n -> LIMIT n
        List<Token> Top(List<Token> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("SELECT") && !t[i].Is("DELETE") && !t[i].Is("UPDATE")) continue;
                int k = i + 1;
                if (k < t.Count && (t[k].Is("DISTINCT") || t[k].Is("ALL"))) k++;
                if (k >= t.Count || !t[k].Is("TOP")) continue;
                List<Token> count;
                int end;
                if (t[k + 1].Kind == Tk.LParen) { end = Match(t, k + 1); count = t.GetRange(k + 1, end - k); }
                else { end = k + 1; count = new List<Token> { t[k + 1] }; }
                int after = end + 1;
                bool percent = after < t.Count && t[after].Is("PERCENT");
                if (percent) after++;
                // WITH TIES is dropped, so rows that tie with the last one under ORDER BY are not
                // added, as they would be in SQL Server.
                if (after + 1 < t.Count && t[after].Is("WITH") && t[after + 1].Is("TIES")) after += 2;
                t.RemoveRange(k, after - k);
                // TOP n PERCENT is removed without any limit, so every row comes back, unlike SQL
                // Server, which returns only that share of the rows.
                if (percent) continue;
                // In DELETE and UPDATE the TOP clause is removed and no limit takes its place, so
                // all matching rows are changed, unlike SQL Server, which changes at most n.
                if (!t[i].Is("SELECT")) continue;
                // the end of this SELECT: a closing paren of its level, a UNION/EXCEPT/INTERSECT, or the end
                int depth = 0, pos = t.Count, orderBy = -1;
                bool leads = false, follows = i > 0 && (IsSetOp(t[i - 1]) || t[i - 1].Is("ALL") && i > 1 && t[i - 2].Is("UNION"));
                for (int j = i + 1; j < t.Count; j++)
                {
                    if (t[j].Kind == Tk.LParen) depth++;
                    else if (t[j].Kind == Tk.RParen) { if (depth == 0) { pos = j; break; } depth--; }
                    else if (depth == 0 && IsSetOp(t[j])) { pos = j; leads = true; break; }
                    else if (depth == 0 && t[j].Kind == Tk.Semi) { pos = j; break; }
                    else if (depth == 0 && orderBy < 0 && t[j].Is("ORDER")) orderBy = j;
                }
                var ins = new List<Token> { new Token(Tk.Ident, "LIMIT") { Raw = true } };
                ins.AddRange(count);
                if (!leads && !follows) { t.InsertRange(pos, ins); continue; }
                // one arm of a UNION/EXCEPT/INTERSECT: TOP limits that arm only, while a LIMIT there would end the whole
                // compound in SQLite, so the arm becomes SELECT * FROM (arm LIMIT n); the last arm's ORDER BY is the compound's.
                if (follows && orderBy >= 0) pos = orderBy;
                ins.Add(new Token(Tk.RParen, ")"));
                t.InsertRange(pos, ins);
                t.InsertRange(i, new[] { new Token(Tk.Ident, "SELECT") { Raw = true }, Token.Op("*"), new Token(Tk.Ident, "FROM") { Raw = true }, new Token(Tk.LParen, "(") });
                i += 4;
            }
            return t;
        }

        static bool IsSetOp(Token x) => x.Is("UNION") || x.Is("EXCEPT") || x.Is("INTERSECT");

        // ---------- a + b -> __add(a, b), as T-SQL adds numbers and joins strings
        List<Token> Adds(List<Token> t)
        {
            // first the insides of parentheses
            var r = new List<Token>();
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].Kind == Tk.LParen)
                {
                    int c = Match(t, i);
                    r.Add(t[i]);
                    r.AddRange(Adds(t.GetRange(i + 1, c - i - 1)));
                    r.Add(t[c]);
                    i = c; continue;
                }
                r.Add(t[i]);
            }
            // then chains at this level
            var output = new List<Token>();
            var chain = new List<List<Token>>(); var ops = new List<string>();
            var term = new List<Token>();
            bool hasPlus = false;
            void FlushChain()
            {
                if (term.Count > 0 || chain.Count > 0) chain.Add(term);
                if (hasPlus && chain.Count > 1 && chain.All(c => c.Count > 0))
                {
                    var acc = chain[0];
                    for (int k = 1; k < chain.Count; k++)
                    {
                        var n = new List<Token>();
                        if (ops[k - 1] == "+") { n.Add(Token.Id("__add")); n.Add(new Token(Tk.LParen, "(")); n.AddRange(acc); n.Add(new Token(Tk.Comma, ",")); n.AddRange(chain[k]); n.Add(new Token(Tk.RParen, ")")); }
                        else { n.Add(new Token(Tk.LParen, "(")); n.AddRange(acc); n.Add(Token.Op(ops[k - 1])); n.AddRange(chain[k]); n.Add(new Token(Tk.RParen, ")")); }
                        acc = n;
                    }
                    output.AddRange(acc);
                }
                else
                {
                    for (int k = 0; k < chain.Count; k++) { if (k > 0) output.Add(Token.Op(ops[k - 1])); output.AddRange(chain[k]); }
                }
                chain = new List<List<Token>>(); ops = new List<string>(); term = new List<Token>(); hasPlus = false;
            }
            for (int i = 0; i < r.Count; i++)
            {
                var x = r[i];
                if (x.Kind == Tk.LParen)
                {
                    int c = MatchFlat(r, i);
                    term.AddRange(r.GetRange(i, c - i + 1)); i = c; continue;
                }
                if (x.Is("CASE"))
                {
                    int depth = 0, j = i;
                    for (; j < r.Count; j++) { if (r[j].Is("CASE")) depth++; else if (r[j].Is("END") && --depth == 0) break; }
                    var inner = r.GetRange(i + 1, Math.Max(0, Math.Min(j, r.Count) - i - 1));
                    term.Add(x); term.AddRange(Adds(inner)); if (j < r.Count) term.Add(r[j]);
                    i = j; continue;
                }
                bool delim = x.Kind == Tk.Comma || x.Kind == Tk.Semi ||
                    (x.Kind == Tk.Op && x.Text != "+" && x.Text != "-" && x.Text != "*" && x.Text != "/" && x.Text != "%" && x.Text != "&" && x.Text != "|" && x.Text != "^" && x.Text != "~") ||
                    (x.Kind == Tk.Ident && !x.Quoted && Keywords.Contains(x.Text));
                if (delim) { FlushChain(); output.Add(x); continue; }
                if (x.Kind == Tk.Op && (x.Text == "+" || x.Text == "-") && term.Count > 0)
                {
                    chain.Add(term); ops.Add(x.Text); term = new List<Token>();
                    if (x.Text == "+") hasPlus = true;
                    continue;
                }
                term.Add(x);
            }
            FlushChain();
            return output;
        }

        static int MatchFlat(List<Token> t, int open) => Match(t, open);

        // ---------- emit SQLite text
        public static string Emit(List<Token> t)
        {
            var sb = new StringBuilder();
            Token prev = null;
            foreach (var x in t)
            {
                bool noSpace = prev == null || prev.Kind == Tk.Dot || x.Kind == Tk.Dot || x.Kind == Tk.Comma || x.Kind == Tk.RParen || prev.Kind == Tk.LParen ||
                    (x.Kind == Tk.LParen && prev.Kind == Tk.Ident && !prev.Quoted);
                if (!noSpace) sb.Append(' ');
                sb.Append(Text(x));
                prev = x;
            }
            return sb.ToString();
        }

        public static string Text(Token x)
        {
            switch (x.Kind)
            {
                case Tk.String: return "'" + x.Text.Replace("'", "''") + "'";
                case Tk.Hex: return "X'" + (x.Text.Length % 2 == 1 ? "0" + x.Text : x.Text) + "'";
                case Tk.Ident:
                    if (x.Raw) return x.Text;
                    if (x.Quoted || SqliteReserved.Contains(x.Text) || x.Text.Contains('#') || x.Text.Contains('$') || x.Text.Contains('@')) return "\"" + x.Text.Replace("\"", "\"\"") + "\"";
                    return x.Text;
                case Tk.Op:
                    if (x.Text == "!<") return ">=";
                    if (x.Text == "!>") return "<=";
                    return x.Text;
                default: return x.Text;
            }
        }
    }
}
