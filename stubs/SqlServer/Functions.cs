// Stand-in for Microsoft SQL Server: the T-SQL built-in functions the suite's SQL calls, registered as
// SQLite functions (GETDATE, DATEADD, DATEDIFF, CONVERT, CHARINDEX, LEN, NEWID, string +, OBJECT_ID ...).
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public static class Functions
    {
        static bool Null(object v) => v == null || v is DBNull;
        static string Str(object v) => v is double d ? d.ToString("G", CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
        static long Lng(object v) => v is string s ? (long)double.Parse(s, CultureInfo.InvariantCulture) : Convert.ToInt64(v is double d ? Math.Truncate(d) : v);
        static double Dbl(object v) => Convert.ToDouble(v, CultureInfo.InvariantCulture);
        static bool IsNumber(object v) => v is long || v is double;

        public static void Register(SqliteConnection c, Server server, Session s)
        {
            c.CreateFunction("__add", (object a, object b) =>
            {
                if (Null(a) || Null(b)) return (object)DBNull.Value;
                if (IsNumber(a) && IsNumber(b)) return a is long x && b is long y ? (object)(x + y) : Dbl(a) + Dbl(b);
                if (a is byte[] ba && b is byte[] bb) return ba.Concat(bb).ToArray();
                if (a is string sa && IsNumber(b)) { if (double.TryParse(sa, NumberStyles.Float, CultureInfo.InvariantCulture, out var da)) return b is long lb && long.TryParse(sa, out var la) ? la + lb : (object)(da + Dbl(b)); if (Session.ParseDate(sa) is DateTime dt) return Session.DateText(dt.AddDays(Dbl(b))); return sa + Str(b); }
                if (b is string sb && IsNumber(a)) { if (double.TryParse(sb, NumberStyles.Float, CultureInfo.InvariantCulture, out var db)) return a is long la && long.TryParse(sb, out var lb) ? la + lb : (object)(Dbl(a) + db); return Str(a) + sb; }
                return Str(a) + Str(b);
            }, true);
            c.CreateFunction("__left", (object a, object n) => Null(a) || Null(n) ? (object)DBNull.Value : Str(a).Substring(0, (int)Math.Max(0, Math.Min(Lng(n), Str(a).Length))), true);
            c.CreateFunction("__right", (object a, object n) =>
            {
                if (Null(a) || Null(n)) return (object)DBNull.Value;
                string x = Str(a); int k = (int)Math.Max(0, Math.Min(Lng(n), x.Length));
                return x.Substring(x.Length - k);
            }, true);
            c.CreateFunction("len", (object a) => Null(a) ? (object)DBNull.Value : (long)Str(a).TrimEnd(' ').Length, true);
            // Any value that is not a byte array is counted as UTF-16, two bytes per character.
            // SQL Server counts varchar text at one byte per character, so DATALENGTH('abc') is 3
            // there but 6 here.
            c.CreateFunction("datalength", (object a) => Null(a) ? (object)DBNull.Value : a is byte[] b ? b.Length : (long)Encoding.Unicode.GetByteCount(Str(a)), true);
            c.CreateFunction("charindex", (object f, object a) => Null(f) || Null(a) ? (object)DBNull.Value : (long)(Str(a).IndexOf(Str(f), StringComparison.OrdinalIgnoreCase) + 1), true);
            c.CreateFunction("charindex", (object f, object a, object st) =>
            {
                if (Null(f) || Null(a)) return (object)DBNull.Value;
                int start = Null(st) ? 0 : (int)Math.Max(0, Lng(st) - 1);
                string x = Str(a);
                if (start > x.Length) return 0L;
                return (long)(x.IndexOf(Str(f), start, StringComparison.OrdinalIgnoreCase) + 1);
            }, true);
            c.CreateFunction("getdate", () => Session.DateText(DateTime.Now));
            c.CreateFunction("sysdatetime", () => Session.DateText(DateTime.Now));
            c.CreateFunction("getutcdate", () => Session.DateText(DateTime.UtcNow));
            c.CreateFunction("sysutcdatetime", () => Session.DateText(DateTime.UtcNow));
            c.CreateFunction("newid", () => Guid.NewGuid().ToString("D").ToUpperInvariant());
            c.CreateFunction("dateadd", (string part, object n, object d) =>
            {
                if (Null(n) || Null(d)) return (object)DBNull.Value;
                var dt = Session.ParseDate(d) ?? throw new SqliteException("Conversion failed when converting date and/or time from character string.", 1);
                long k = Lng(n);
                switch (part)
                {
                    case "year": dt = dt.AddYears((int)k); break;
                    case "quarter": dt = dt.AddMonths((int)k * 3); break;
                    case "month": dt = dt.AddMonths((int)k); break;
                    case "week": dt = dt.AddDays(7 * k); break;
                    case "hour": dt = dt.AddHours(k); break;
                    case "minute": dt = dt.AddMinutes(k); break;
                    case "second": dt = dt.AddSeconds(k); break;
                    case "millisecond": dt = dt.AddMilliseconds(k); break;
                    default: dt = dt.AddDays(k); break;
                }
                return Session.DateText(dt);
            }, true);
            c.CreateFunction("datediff", (string part, object a, object b) =>
            {
                if (Null(a) || Null(b)) return (object)DBNull.Value;
                var x = Session.ParseDate(a).Value; var y = Session.ParseDate(b).Value;
                switch (part)
                {
                    case "year": return (long)(y.Year - x.Year);
                    case "quarter": return (long)((y.Year - x.Year) * 4 + (y.Month - 1) / 3 - (x.Month - 1) / 3);
                    case "month": return (long)((y.Year - x.Year) * 12 + y.Month - x.Month);
                    case "week": return (long)((y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).Days / 7);
                    case "hour": return (long)Math.Round((Trunc(y, TimeSpan.TicksPerHour) - Trunc(x, TimeSpan.TicksPerHour)).TotalHours);
                    case "minute": return (long)Math.Round((Trunc(y, TimeSpan.TicksPerMinute) - Trunc(x, TimeSpan.TicksPerMinute)).TotalMinutes);
                    case "second": return (long)Math.Round((Trunc(y, TimeSpan.TicksPerSecond) - Trunc(x, TimeSpan.TicksPerSecond)).TotalSeconds);
                    case "millisecond": return (long)Math.Round((y - x).TotalMilliseconds);
                    default: return (long)(y.Date - x.Date).Days;
                }
            }, true);
            c.CreateFunction("datepart", (string part, object d) => Null(d) ? (object)DBNull.Value : DatePart(part, Session.ParseDate(d).Value), true);
            c.CreateFunction("datename", (string part, object d) =>
            {
                if (Null(d)) return (object)DBNull.Value;
                var dt = Session.ParseDate(d).Value;
                if (part == "month") return CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(dt.Month);
                if (part == "weekday") return dt.DayOfWeek.ToString();
                return Str(DatePart(part, dt));
            }, true);
            c.CreateFunction("year", (object d) => Null(d) ? (object)DBNull.Value : (long)Session.ParseDate(d).Value.Year, true);
            c.CreateFunction("month", (object d) => Null(d) ? (object)DBNull.Value : (long)Session.ParseDate(d).Value.Month, true);
            c.CreateFunction("day", (object d) => Null(d) ? (object)DBNull.Value : (long)Session.ParseDate(d).Value.Day, true);
            c.CreateFunction("__convert", (string type, object v) => Convert_(type, v, null), true);
            c.CreateFunction("__convert", (string type, object v, object style) => Convert_(type, v, Null(style) ? (long?)null : Lng(style)), true);
            c.CreateFunction("space", (object n) => Null(n) ? (object)DBNull.Value : new string(' ', (int)Math.Max(0, Lng(n))), true);
            c.CreateFunction("replicate", (object a, object n) => Null(a) || Null(n) ? (object)DBNull.Value : string.Concat(Enumerable.Repeat(Str(a), (int)Math.Max(0, Lng(n)))), true);
            // The number is only padded on the left to the length. SQL Server fills the result
            // with asterisks when the number is wider than the length, so STR(12345, 2) gives '**'
            // there but '12345' here.
            c.CreateFunction("str", (object a) => Null(a) ? (object)DBNull.Value : Math.Round(Dbl(a)).ToString(CultureInfo.InvariantCulture).PadLeft(10), true);
            c.CreateFunction("str", (object a, object len) => Null(a) ? (object)DBNull.Value : Math.Round(Dbl(a)).ToString(CultureInfo.InvariantCulture).PadLeft((int)Lng(len)), true);
            c.CreateFunction("str", (object a, object len, object dec) => Null(a) ? (object)DBNull.Value : Dbl(a).ToString("F" + Lng(dec), CultureInfo.InvariantCulture).PadLeft((int)Lng(len)), true);
            // Only long or double values, or text that double.TryParse accepts with
            // NumberStyles.Float, count as numeric. SQL Server's ISNUMERIC also returns 1 for some
            // non-numbers such as a lone currency sign, which gives 0 here.
            c.CreateFunction("isnumeric", (object a) => Null(a) ? 0L : IsNumber(a) ? 1L : double.TryParse(Str(a), NumberStyles.Float, CultureInfo.InvariantCulture, out _) ? 1L : 0L, true);
            c.CreateFunction("isdate", (object a) => Null(a) ? 0L : Session.ParseDate(a is string ? a : Str(a)) != null && !IsNumber(a) ? 1L : 0L, true);
            c.CreateFunction("floor", (object a) => Null(a) ? (object)DBNull.Value : a is long ? a : Math.Floor(Dbl(a)), true);
            c.CreateFunction("ceiling", (object a) => Null(a) ? (object)DBNull.Value : a is long ? a : Math.Ceiling(Dbl(a)), true);
            c.CreateFunction("power", (object a, object b) => Null(a) || Null(b) ? (object)DBNull.Value : Math.Pow(Dbl(a), Dbl(b)), true);
            // A negative argument gives NaN instead of the error that SQL Server raises for
            // SQRT(-1). LOG and LOG10 below likewise give NaN or -Infinity where SQL Server raises
            // an invalid floating point operation.
            c.CreateFunction("sqrt", (object a) => Null(a) ? (object)DBNull.Value : Math.Sqrt(Dbl(a)), true);
            c.CreateFunction("square", (object a) => Null(a) ? (object)DBNull.Value : Dbl(a) * Dbl(a), true);
            c.CreateFunction("log", (object a) => Null(a) ? (object)DBNull.Value : Math.Log(Dbl(a)), true);
            c.CreateFunction("log10", (object a) => Null(a) ? (object)DBNull.Value : Math.Log10(Dbl(a)), true);
            c.CreateFunction("exp", (object a) => Null(a) ? (object)DBNull.Value : Math.Exp(Dbl(a)), true);
            c.CreateFunction("pi", () => Math.PI, true);
            c.CreateFunction("reverse", (object a) => Null(a) ? (object)DBNull.Value : new string(Str(a).Reverse().ToArray()), true);
            c.CreateFunction("stuff", (object a, object st, object len, object rep) =>
            {
                if (Null(a) || Null(st) || Null(len)) return (object)DBNull.Value;
                string x = Str(a); int k = (int)Lng(st) - 1; int l = (int)Lng(len);
                if (k < 0 || k > x.Length) return DBNull.Value;
                return x.Substring(0, k) + (Null(rep) ? "" : Str(rep)) + x.Substring(Math.Min(x.Length, k + l));
            }, true);
            c.CreateFunction("concat", (object[] args) => string.Concat(args.Where(a => !Null(a)).Select(Str)), true);
            c.CreateFunction("nchar", (object n) => Null(n) ? (object)DBNull.Value : ((char)Lng(n)).ToString(), true);
            c.CreateFunction("ascii", (object a) => Null(a) || Str(a).Length == 0 ? (object)DBNull.Value : (long)Str(a)[0], true);
            c.CreateFunction("error_message", () => s?.LastErrorMessage ?? "");
            c.CreateFunction("error_number", () => (long)(s?.LastErrorNumber ?? 0));
            // The severity, state and line are fixed values and the procedure is always NULL,
            // whatever error was last raised. SQL Server reports them from that error.
            c.CreateFunction("error_severity", () => 16L);
            c.CreateFunction("error_state", () => 1L);
            c.CreateFunction("error_line", () => 1L);
            c.CreateFunction("error_procedure", () => (object)DBNull.Value);

            // metadata functions
            c.CreateFunction("__object_id", (object name) => ObjectId(server, s, name, null));
            c.CreateFunction("__object_id", (object name, object type) => ObjectId(server, s, name, Null(type) ? null : Str(type)));
            c.CreateFunction("__object_name", (object id) =>
            {
                if (Null(id)) return (object)DBNull.Value;
                var n = server.ObjectName(Lng(id));
                return n.HasValue ? n.Value.name : (object)DBNull.Value;
            });
            c.CreateFunction("__objectproperty", (object id, object prop) =>
            {
                if (Null(id) || Null(prop) || s == null) return (object)DBNull.Value;
                var n = server.ObjectName(Lng(id));
                if (!n.HasValue || !s.ObjectExists(n.Value.name, out var type)) return DBNull.Value;
                switch (Str(prop).ToLowerInvariant())
                {
                    case "isprimarykey": return type == "PK" ? 1L : 0L;
                    case "isusertable": case "istable": return type == "U" ? 1L : 0L;
                    case "isview": return type == "V" ? 1L : 0L;
                    case "isprocedure": return type == "P" ? 1L : 0L;
                    default: return 0L;
                }
            });
            c.CreateFunction("__db_id", () => s == null ? (object)DBNull.Value : DbId(server, s.CurrentDatabase));
            c.CreateFunction("__db_id", (object name) => Null(name) ? (object)DBNull.Value : DbId(server, Str(name)));
            c.CreateFunction("__db_name", () => s?.CurrentDatabase ?? "master");
            c.CreateFunction("__db_name", (object id) =>
            {
                if (Null(id)) return (object)DBNull.Value;
                foreach (var d in server.Databases()) if (d.id == Lng(id)) return d.name;
                return DBNull.Value;
            });
            c.CreateFunction("__serverproperty", (object prop) =>
            {
                // Each property has a fixed answer except the server and machine names, which come
                // from the server object, unlike a real server, which reports its own edition,
                // version and collation. Unknown properties give NULL, as in SQL Server.
                switch (Str(prop).ToLowerInvariant())
                {
                    case "edition": return "Express Edition (64-bit)";
                    case "productversion": return "11.0.7001.0";
                    case "productlevel": return "SP4";
                    case "collation": return "SQL_Latin1_General_CP1_CI_AS";
                    case "servername": case "machinename": return server.Name;
                    case "instancename": return (object)DBNull.Value;
                    case "engineedition": return 4L;
                    case "isintegratedsecurityonly": return 0L;
                    default: return DBNull.Value;
                }
            });
            c.CreateFunction("__databasepropertyex", (object db, object prop) =>
            {
                if (Null(db) || server.PathOf(Str(db)) == null) return (object)DBNull.Value;
                switch (Str(prop).ToLowerInvariant())
                {
                    // The status, access, collation and recovery are fixed for every database that
                    // has a file path. A real server reports each database's actual settings.
                    case "status": return "ONLINE";
                    case "useraccess": return "MULTI_USER";
                    case "collation": return "SQL_Latin1_General_CP1_CI_AS";
                    case "recovery": return "SIMPLE";
                    default: return DBNull.Value;
                }
            });
            c.CreateFunction("__ident_current", (object t) => Null(t) || s == null ? (object)DBNull.Value : s.IdentCurrent(Str(t)));
            c.CreateFunction("__col_length", (object t, object col) =>
            {
                if (Null(t) || Null(col) || s == null) return (object)DBNull.Value;
                try
                {
                    foreach (var ci in s.TableInfo(Str(t)))
                        if (ci.name.Equals(Str(col), StringComparison.OrdinalIgnoreCase))
                        {
                            var cc = Session.ColumnForType(ci.type, ci.name);
                            // Any column whose type does not map to NVarChar reports 8 bytes. SQL
                            // Server reports the real storage size, for example 4 for int. An
                            // nvarchar(max) column gives -1, as in SQL Server.
                            return cc.Type == SqlType.NVarChar ? (cc.Length < 0 ? -1L : cc.Length * 2L) : 8L;
                        }
                }
                catch (SqlError) { }
                return DBNull.Value;
            });
            c.CreateFunction("__user_name", () => "dbo");
            // The id is ignored and every caller is "dbo". SQL Server looks up the user with that
            // id and returns NULL for an unknown one.
            c.CreateFunction("__user_name", (object id) => "dbo");
            c.CreateFunction("__suser_sname", () => s?.User ?? "sa");
            c.CreateFunction("__suser_name", () => s?.User ?? "sa");
            c.CreateFunction("__host_name", () => Environment.MachineName);
            // Always empty, whereas SQL Server returns the application name that the client sent
            // at login.
            c.CreateFunction("__app_name", () => "");
            // Every role check answers 1, for any role or login. SQL Server returns 0 for
            // non-members and NULL for a role that does not exist.
            c.CreateFunction("__is_member", (object role) => 1L);
            c.CreateFunction("__is_srvrolemember", (object role) => 1L);
            c.CreateFunction("__is_srvrolemember", (object role, object login) => 1L);
            c.CreateFunction("__has_dbaccess", (object db) => Null(db) ? (object)DBNull.Value : server.PathOf(Str(db)) != null ? 1L : 0L);
        }

        static object DbId(Server server, string name)
        {
            foreach (var d in server.Databases()) if (d.name.Equals(name.Trim('[', ']'), StringComparison.OrdinalIgnoreCase)) return d.id;
            return DBNull.Value;
        }

        static object ObjectId(Server server, Session s, object name, string type)
        {
            if (Null(name) || s == null) return DBNull.Value;
            string n = Str(name);
            var parts = n.Split('.');
            string obj = parts[parts.Length - 1].Trim('[', ']');
            if (!s.ObjectExists(n, out var t)) return DBNull.Value;
            if (type != null && !type.Trim().Equals(t, StringComparison.OrdinalIgnoreCase) && !(type.Trim() == "U" && t == "U")) return DBNull.Value;
            return server.ObjectId(n.StartsWith("tempdb", StringComparison.OrdinalIgnoreCase) || obj.StartsWith("#") ? "tempdb" : s.CurrentDatabase, obj);
        }

        static DateTime Trunc(DateTime d, long ticks) => new DateTime(d.Ticks - d.Ticks % ticks);

        static long DatePart(string part, DateTime d)
        {
            switch (part)
            {
                case "year": return d.Year;
                case "quarter": return (d.Month - 1) / 3 + 1;
                case "month": return d.Month;
                case "dayofyear": return d.DayOfYear;
                case "week": return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                case "weekday": return (long)d.DayOfWeek + 1;
                case "hour": return d.Hour;
                case "minute": return d.Minute;
                case "second": return d.Second;
                case "millisecond": return d.Millisecond;
                default: return d.Day;
            }
        }

        static readonly string[] Months = CultureInfo.InvariantCulture.DateTimeFormat.AbbreviatedMonthNames;

        static object Convert_(string type, object v, long? style)
        {
            if (Null(v)) return DBNull.Value;
            string t = type.Replace(" ", "");
            int par = t.IndexOf('(');
            string bt = par >= 0 ? t.Substring(0, par) : t;
            int len = 0;
            if (par >= 0) { var a = t.Substring(par + 1).TrimEnd(')').Split(','); if (a[0] != "max") int.TryParse(a[0], out len); }
            try
            {
                switch (bt)
                {
                    case "varchar": case "nvarchar": case "char": case "nchar": case "text": case "ntext": case "sysname":
                        {
                            string r;
                            if (style.HasValue && v is string sv && Session.ParseDate(sv) is DateTime dt && !double.TryParse(sv, out _)) r = FormatDate(dt, style.Value);
                            else if (v is byte[] b) r = Encoding.Latin1.GetString(b);
                            else r = Str(v);
                            if (par < 0 && (bt == "varchar" || bt == "nvarchar" || bt == "char" || bt == "nchar")) len = 30;
                            if (len > 0 && r.Length > len) r = r.Substring(0, len);
                            if ((bt == "char" || bt == "nchar") && len > 0) r = r.PadRight(len);
                            return r;
                        }
                    case "int": case "bigint": case "smallint": case "tinyint":
                        if (v is string si) return long.Parse(si.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture);
                        return Lng(v);
                    case "bit":
                        if (v is string sbit)
                        {
                            if (sbit.Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) return 1L;
                            if (sbit.Trim().Equals("false", StringComparison.OrdinalIgnoreCase)) return 0L;
                            return double.Parse(sbit.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture) != 0 ? 1L : 0L;
                        }
                        return Dbl(v) != 0 ? 1L : 0L;
                    case "float": case "real":
                        return v is string sf ? double.Parse(sf.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture) : Dbl(v);
                    case "decimal": case "numeric": case "money": case "smallmoney":
                        {
                            double x = v is string sd ? double.Parse(sd.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture) : Dbl(v);
                            int scale = bt.EndsWith("money") ? 4 : 0;
                            if (par >= 0) { var a = t.Substring(par + 1).TrimEnd(')').Split(','); scale = a.Length > 1 ? int.Parse(a[1]) : 0; }
                            return Math.Round(x, scale, MidpointRounding.AwayFromZero);
                        }
                    case "datetime": case "smalldatetime": case "datetime2":
                        {
                            if (v is string empty && empty.Trim() == "") return Session.DateText(new DateTime(1900, 1, 1));
                            var dt = v is string ds && style.HasValue ? ParseStyled(ds, style.Value) : Session.ParseDate(v);
                            if (dt == null) throw new FormatException();
                            return Session.DateText(dt.Value);
                        }
                    case "date":
                        {
                            var dt = v is string ds && style.HasValue ? ParseStyled(ds, style.Value) : Session.ParseDate(v);
                            if (dt == null) throw new FormatException();
                            return dt.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
                        }
                    case "uniqueidentifier":
                        return (v is byte[] g && g.Length == 16 ? new Guid(g) : Guid.Parse(Str(v))).ToString("D").ToUpperInvariant();
                    case "varbinary": case "binary": case "image":
                        return v is byte[] ? v : v is string sb ? Encoding.Latin1.GetBytes(sb) : BitConverter.GetBytes(Lng(v));
                    default: return v;
                }
            }
            catch (FormatException)
            {
                throw new SqliteException($"Conversion failed when converting the value '{Str(v)}' to data type {bt}.", 1);
            }
        }

        static DateTime? ParseStyled(string s, long style)
        {
            string[] f;
            switch (style)
            {
                case 101: f = new[] { "MM/dd/yyyy", "M/d/yyyy", "MM/dd/yyyy HH:mm:ss" }; break;
                case 103: f = new[] { "dd/MM/yyyy", "d/M/yyyy", "dd/MM/yyyy HH:mm:ss" }; break;
                case 104: f = new[] { "dd.MM.yyyy" }; break;
                case 112: f = new[] { "yyyyMMdd" }; break;
                default: return Session.ParseDate(s);
            }
            if (DateTime.TryParseExact(s.Trim(), f, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d)) return d;
            return Session.ParseDate(s);
        }

        static string FormatDate(DateTime d, long style)
        {
            var ci = CultureInfo.InvariantCulture;
            switch (style)
            {
                case 1: return d.ToString("MM/dd/yy", ci);
                case 101: return d.ToString("MM/dd/yyyy", ci);
                case 3: return d.ToString("dd/MM/yy", ci);
                case 103: return d.ToString("dd/MM/yyyy", ci);
                case 102: return d.ToString("yyyy.MM.dd", ci);
                case 104: return d.ToString("dd.MM.yyyy", ci);
                case 108: case 8: return d.ToString("HH:mm:ss", ci);
                case 111: return d.ToString("yyyy/MM/dd", ci);
                case 112: return d.ToString("yyyyMMdd", ci);
                case 20: case 120: return d.ToString("yyyy-MM-dd HH:mm:ss", ci);
                case 21: case 121: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", ci);
                case 126: return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", ci);
                case 127: return d.ToString("yyyy-MM-ddTHH:mm:ss.fffZ", ci);
                case 9: case 109: return Months[d.Month - 1] + " " + d.Day.ToString().PadLeft(2) + " " + d.Year + " " + d.ToString("h:mm:ss:ffftt", ci);
                default: return Months[d.Month - 1] + " " + d.Day.ToString().PadLeft(2) + " " + d.Year + " " + d.ToString("h:mmtt", ci).PadLeft(7);
            }
        }
    }
}
