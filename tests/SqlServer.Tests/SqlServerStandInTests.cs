/*
 * Runs ADO.NET SqlClient tests against one server process that StandInFixture starts for the whole
 * class and shares through xUnit's IClassFixture. Each test opens its own database through
 * NewDatabase, which creates it on master only when it is absent. Tests that may find a database
 * from an earlier run therefore guard CREATE TABLE with OBJECT_ID checks and empty their tables
 * first. The tests cover typed parameter round trips, multi-statement T-SQL batches, nested outer
 * joins, string-to-bit conversion, stored procedures with output and return values, transactions,
 * error numbers, loading a schema script split at GO lines, and attaching a copied database file.
 */
using System;
using System.Collections.Generic;
using SqlServerStandIn;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>
    /// xUnit builds a single StandInFixture before the first test of this class and disposes it
    /// after the last, so every test talks to the same port; test order is not fixed, which is why
    /// each test works in a database of its own name.
    /// </summary>
    public class SqlServerStandInTests : IClassFixture<StandInFixture>
    {
        readonly StandInFixture _f;
        public SqlServerStandInTests(StandInFixture f) { _f = f; }

        /// <summary>
        /// Connects to master, creates the database only if DB_ID finds none, and closes that
        /// connection before opening and returning a second one whose Initial Catalog is the name;
        /// the caller owns the returned connection and must dispose it. The name goes into the SQL
        /// as given, once inside a string literal and once inside brackets.
        /// </summary>
        SqlConnection NewDatabase(string name)
        {
            using (var m = new SqlConnection(_f.ConnectionString("master")))
            {
                m.Open();
                new SqlCommand("IF DB_ID(N'" + name + "') IS NULL CREATE DATABASE [" + name + "]", m).ExecuteNonQuery();
            }
            var c = new SqlConnection(_f.ConnectionString(name));
            c.Open();
            return c;
        }

        /// <summary>
        /// Returns ExecuteNonQuery's count of affected rows, which some tests assert; the
        /// transaction argument is attached to the command when one is given.
        /// </summary>
        static int Exec(SqlConnection c, string sql, SqlTransaction tx = null) => new SqlCommand(sql, c, tx).ExecuteNonQuery();

        [Fact]
        public void Connects_and_round_trips_the_column_types_through_a_parameterised_query()
        {
            using (var c = NewDatabase("types_db"))
            {
                Assert.Equal("types_db", c.Database);
                // IDENTITY(1,1) gives the first row id 1, which the SCOPE_IDENTITY check below
                // relies on; the table has one column for each SqlDbType sent in the insert, in
                // the same order the reader reads them back.
                Exec(c, "CREATE TABLE [dbo].[t] ([id] int IDENTITY(1,1) NOT NULL PRIMARY KEY, [b] bigint, [s] smallint, [ty] tinyint, [bt] bit, " +
                        "[f] float, [r] real, [d] decimal(10,3), [m] money, [dt] datetime, [g] uniqueidentifier, [ch] char(4), [vc] varchar(20), " +
                        "[nv] nvarchar(50), [tx] text, [vb] varbinary(max), [im] image)");
                var g = Guid.NewGuid();
                // datetime stores time in steps of 1/300 second, and 100 ms is exactly 30 such
                // steps, so the value read back can be compared with Equal and no rounding
                // tolerance.
                var when = new DateTime(2024, 5, 6, 7, 8, 9, 100);
                // SCOPE_IDENTITY() comes back typed as numeric, so the scalar is a decimal; that
                // is why it goes through Convert.ToDecimal and is compared with 1m rather than 1.
                var ins = new SqlCommand("INSERT INTO t (b, s, ty, bt, f, r, d, m, dt, g, ch, vc, nv, tx, vb, im) " +
                                         "VALUES (@b, @s, @ty, @bt, @f, @r, @d, @m, @dt, @g, @ch, @vc, @nv, @tx, @vb, @im); SELECT SCOPE_IDENTITY()", c);
                ins.Parameters.Add("@b", SqlDbType.BigInt).Value = 5000000000L;
                ins.Parameters.Add("@s", SqlDbType.SmallInt).Value = (short)-7;
                ins.Parameters.Add("@ty", SqlDbType.TinyInt).Value = (byte)200;
                ins.Parameters.Add("@bt", SqlDbType.Bit).Value = true;
                ins.Parameters.Add("@f", SqlDbType.Float).Value = 1.25;
                ins.Parameters.Add("@r", SqlDbType.Real).Value = 2.5f;
                ins.Parameters.Add("@d", SqlDbType.Decimal).Value = 12.345m;
                ins.Parameters.Add("@m", SqlDbType.Money).Value = 99.99m;
                ins.Parameters.Add("@dt", SqlDbType.DateTime).Value = when;
                ins.Parameters.Add("@g", SqlDbType.UniqueIdentifier).Value = g;
                // char(4) pads "ab" with two trailing spaces in storage, so the read-back value is
                // trimmed before comparison.
                ins.Parameters.Add("@ch", SqlDbType.Char, 4).Value = "ab";
                ins.Parameters.Add("@vc", SqlDbType.VarChar, 20).Value = "Motor 1";
                ins.Parameters.Add("@nv", SqlDbType.NVarChar, 50).Value = "Moteur \u00e9l\u00e9ment";
                // 9000 characters is more than the 8000 a plain varchar column can hold, so this
                // sends a long value through the text type.
                ins.Parameters.Add("@tx", SqlDbType.Text).Value = new string('x', 9000);
                // A size of -1 makes the parameter varbinary(max).
                ins.Parameters.Add("@vb", SqlDbType.VarBinary, -1).Value = new byte[] { 1, 2, 3 };
                ins.Parameters.Add("@im", SqlDbType.Image).Value = new byte[10000];
                Assert.Equal(1m, Convert.ToDecimal(ins.ExecuteScalar()));

                // "motor%" matches the stored "Motor 1" only if LIKE compares without regard to
                // case, so this line also checks the server's case-insensitive comparison.
                var sel = new SqlCommand("SELECT * FROM dbo.t WHERE g = @g AND vc LIKE @like", c);
                sel.Parameters.AddWithValue("@g", g);
                sel.Parameters.AddWithValue("@like", "motor%");
                using (var r = sel.ExecuteReader())
                {
                    Assert.True(r.Read());
                    // SELECT * returns columns in CREATE TABLE order, so ordinal 0 is id and
                    // ordinal 16 is im.
                    Assert.Equal(1, r.GetInt32(0));
                    Assert.Equal(5000000000L, r.GetInt64(1));
                    Assert.Equal((short)-7, r.GetInt16(2));
                    Assert.Equal((byte)200, r.GetByte(3));
                    Assert.True(r.GetBoolean(4));
                    Assert.Equal(1.25, r.GetDouble(5));
                    Assert.Equal(2.5f, r.GetFloat(6));
                    Assert.Equal(12.345m, r.GetDecimal(7));
                    Assert.Equal(99.99m, r.GetDecimal(8));
                    Assert.Equal(when, r.GetDateTime(9));
                    Assert.Equal(g, r.GetGuid(10));
                    Assert.Equal("ab", r.GetString(11).TrimEnd());
                    Assert.Equal("Motor 1", r.GetString(12));
                    Assert.Equal("Moteur \u00e9l\u00e9ment", r.GetString(13));
                    Assert.Equal(9000, r.GetString(14).Length);
                    Assert.Equal(new byte[] { 1, 2, 3 }, (byte[])r[15]);
                    Assert.Equal(10000, ((byte[])r[16]).Length);
                    Assert.False(r.Read());
                }
            }
        }

        [Fact]
        public void A_batch_runs_its_TSQL_statements_in_order()
        {
            using (var c = NewDatabase("batch_db"))
            {
                // Dropping both tables first means batch_db starts empty on every run; statements
                // on separate lines need no semicolons in T-SQL.
                Exec(c, "IF OBJECT_ID('site') IS NOT NULL DROP TABLE site; IF OBJECT_ID('asset') IS NOT NULL DROP TABLE asset\n" +
                        "CREATE TABLE site (site_code varchar(32) NOT NULL PRIMARY KEY, name nvarchar(50))\n" +
                        "CREATE TABLE asset (UUID uniqueidentifier NOT NULL PRIMARY KEY, site_code varchar(32), user_tag_ident nvarchar(50), gmt_last_updated datetime, lc_status int)");
                // Trace: M-1 is stamped now and M-2 ten days ago, so #recent holds only M-1. The
                // UPDATE makes M-1's status ISNULL(0, 0) + 1 = 1 and leaves M-2 NULL, and @n
                // becomes 2. The SELECT that assigns @n returns no rows to the client, so the
                // first result set is the TOP 1 query. Its DESC order picks M-2, giving "Plant A /
                // M-2", total 2, and style 120 cut to ten characters (yyyy-mm-dd).
                string batch =
                    "SET NOCOUNT ON\n" +
                    "DECLARE @site varchar(32), @n int\n" +
                    "SET @site = '0000000100000002'\n" +
                    "IF NOT EXISTS (SELECT * FROM site WHERE site_code = @site)\n" +
                    "    INSERT INTO site (site_code, name) VALUES (@site, N'Plant A')\n" +
                    "INSERT INTO asset VALUES (NEWID(), @site, 'M-1', GETDATE(), 0)\n" +
                    "INSERT INTO asset VALUES (NEWID(), @site, 'M-2', DATEADD(day, -10, GETDATE()), NULL)\n" +
                    "SELECT * INTO #recent FROM asset WHERE gmt_last_updated > DATEADD(dd, -1, GETDATE())\n" +
                    "UPDATE a SET a.lc_status = ISNULL(a.lc_status, 0) + 1 FROM asset a INNER JOIN #recent r ON a.UUID = r.UUID\n" +
                    "SELECT @n = COUNT(*) FROM asset\n" +
                    "SET NOCOUNT OFF\n" +
                    "SELECT TOP 1 [site].name + ' / ' + asset.user_tag_ident AS label, @n AS total, CONVERT(varchar(10), asset.gmt_last_updated, 120) AS day\n" +
                    "FROM dbo.asset INNER JOIN dbo.[site] ON asset.site_code = [site].site_code ORDER BY asset.user_tag_ident DESC\n" +
                    "SELECT user_tag_ident, lc_status FROM asset ORDER BY user_tag_ident";
                using (var r = new SqlCommand(batch, c).ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal("Plant A / M-2", r["label"]);
                    Assert.Equal(2, r["total"]);
                    // Compares the server's GETDATE-based day with the test's DateTime.Now, so
                    // both sides must read the same local clock.
                    Assert.Equal(DateTime.Now.AddDays(-10).ToString("yyyy-MM-dd"), r["day"]);
                    Assert.True(r.NextResult());
                    var rows = new List<string>();
                    while (r.Read()) rows.Add(r.GetString(0) + "=" + (r.IsDBNull(1) ? "null" : r.GetInt32(1).ToString()));
                    Assert.Equal(new[] { "M-1=1", "M-2=null" }, rows);
                }
                // With NOCOUNT back to its default on a new command, the count reports the one row
                // with lc_status 1, which is M-1.
                Assert.Equal(1, Exec(c, "DELETE asset FROM asset INNER JOIN site ON asset.site_code = site.site_code WHERE asset.lc_status = 1"));
            }
        }

        [Fact]
        public void A_nested_join_binds_its_late_ON_to_the_outer_RIGHT_OUTER_JOIN()
        {
            // the shape of 032 clsDBAssetQrys.query_as: RIGHT OUTER JOIN x INNER JOIN y ON .. RIGHT OUTER JOIN z ON .. ON ..
            using (var c = NewDatabase("join_db"))
            {
                // Each table is created only if missing and then emptied, so a rerun in an
                // existing join_db starts from the same rows. The asset_on_segment row for 'gone'
                // has no matching asset, and model 2 has no asset_model row.
                Exec(c, "IF OBJECT_ID('model') IS NULL CREATE TABLE model (model_id int, name varchar(20)); DELETE FROM model\n" +
                        "IF OBJECT_ID('asset_model') IS NULL CREATE TABLE asset_model (asset_UUID varchar(10), model_id int); DELETE FROM asset_model\n" +
                        "IF OBJECT_ID('health_level_type') IS NULL CREATE TABLE health_level_type (health_lev_type_code int); DELETE FROM health_level_type\n" +
                        "IF OBJECT_ID('asset') IS NULL CREATE TABLE asset (UUID varchar(10), lc_health_level_id int); DELETE FROM asset\n" +
                        "IF OBJECT_ID('asset_on_segment') IS NULL CREATE TABLE asset_on_segment (asset_UUID varchar(10), segment_UUID varchar(10)); DELETE FROM asset_on_segment\n" +
                        "INSERT INTO model VALUES (1, 'M1'); INSERT INTO model VALUES (2, 'unused'); INSERT INTO asset_model VALUES ('A1', 1)\n" +
                        "INSERT INTO health_level_type VALUES (0); INSERT INTO asset VALUES ('A1', 0); INSERT INTO asset VALUES ('A2', 0)\n" +
                        "INSERT INTO asset_on_segment VALUES ('A1', 'S1'); INSERT INTO asset_on_segment VALUES ('A2', 'S2'); INSERT INTO asset_on_segment VALUES ('gone', 'S3')");
                var rows = new List<string>();
                // The last ON belongs to the first RIGHT OUTER JOIN, so everything from
                // health_level_type to asset_on_segment forms one right operand and every
                // asset_on_segment row survives. Trace: S1 reaches A1 and model M1; S2 reaches A2,
                // which has no asset_model row, so model is null; S3's 'gone' matches no asset, so
                // both asset and model are null. Model 2 never joins and does not appear.
                using (var r = new SqlCommand("SELECT asset_on_segment.segment_UUID, asset.UUID, model.name " +
                    "FROM model INNER JOIN asset_model ON model.model_id = asset_model.model_id RIGHT OUTER JOIN health_level_type " +
                    " INNER JOIN asset ON health_level_type.health_lev_type_code=asset.lc_health_level_id " +
                    " RIGHT OUTER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " +
                    " ON asset_model.asset_UUID = asset.UUID ORDER BY asset_on_segment.segment_UUID", c).ExecuteReader())
                    while (r.Read()) rows.Add(string.Join("/", Enumerable.Range(0, 3).Select(i => r.IsDBNull(i) ? "-" : r.GetString(i))));
                Assert.Equal(new[] { "S1/A1/M1", "S2/A2/-", "S3/-/-" }, rows);
            }
        }

        [Fact]
        public void Strings_set_into_or_compared_with_a_bit_column_convert_to_bit()
        {
            // 032 clsDBGlobals sends the XML's "True"/"False" as nvarchar parameters; clsDBTestQrys reads "baseline = 1"
            using (var c = NewDatabase("bit_db"))
            {
                Exec(c, "IF OBJECT_ID('belmemex_test_event') IS NULL CREATE TABLE belmemex_test_event (test_event_id int, baseline bit NULL); DELETE FROM belmemex_test_event");
                var ins = new SqlCommand("INSERT INTO [belmemex_test_event] ([test_event_id], [baseline]) VALUES (@p0, @p1)", c);
                // AddWithValue with strings sends nvarchar parameters, so "1" converts implicitly
                // into the int column and "True"/"False" into the bit column, giving rows (1, 1)
                // and (2, 0).
                ins.Parameters.AddWithValue("@p0", "1"); ins.Parameters.AddWithValue("@p1", "True"); ins.ExecuteNonQuery();
                ins.Parameters["@p0"].Value = "2"; ins.Parameters["@p1"].Value = "False"; ins.ExecuteNonQuery();
                Assert.Equal(1, new SqlCommand("SELECT test_event_id FROM belmemex_test_event WHERE baseline = 1", c).ExecuteScalar());
                // The literal 'false' converts to bit 0 whatever its case, so this finds row 2.
                Assert.Equal(2, new SqlCommand("SELECT test_event_id FROM belmemex_test_event WHERE baseline = 'false'", c).ExecuteScalar());
                var upd = new SqlCommand("UPDATE [belmemex_test_event] SET [baseline] = @p0 WHERE [baseline] = @p1", c);
                upd.Parameters.AddWithValue("@p0", "True"); upd.Parameters.AddWithValue("@p1", "False");
                // Only row 2 holds 0, so one row changes; afterwards both rows hold 1 and the
                // count below is 2.
                Assert.Equal(1, upd.ExecuteNonQuery());
                Assert.Equal(2, new SqlCommand("SELECT COUNT(*) FROM belmemex_test_event WHERE baseline = 'True'", c).ExecuteScalar());
            }
        }

        [Fact]
        public void A_stored_procedure_returns_its_rows_output_parameter_and_status()
        {
            using (var c = NewDatabase("proc_db"))
            {
                Exec(c, "IF OBJECT_ID('messages') IS NULL CREATE TABLE messages (UUID uniqueidentifier NOT NULL PRIMARY KEY, msg_type_id int, title nvarchar(100))");
                // Type 1 has one title and type 2 has two, "b" and "c", which the ORDER BY returns
                // in that order.
                Exec(c, "DELETE FROM messages; INSERT INTO messages VALUES (NEWID(), 1, N'a'); INSERT INTO messages VALUES (NEWID(), 2, N'b'); INSERT INTO messages VALUES (NEWID(), 2, N'c')");
                Exec(c, "IF OBJECT_ID('sp_msgs_of_type') IS NOT NULL DROP PROCEDURE sp_msgs_of_type");
                Exec(c, "CREATE PROCEDURE [dbo].[sp_msgs_of_type] @type int, @count int OUTPUT\nAS\nBEGIN\n" +
                        "  SET NOCOUNT ON\n  SELECT title FROM messages WHERE msg_type_id = @type ORDER BY title\n" +
                        "  SELECT @count = COUNT(*) FROM messages WHERE msg_type_id = @type\n  IF @count = 0 RETURN 1\n  RETURN 0\nEND");
                var cmd = new SqlCommand("sp_msgs_of_type", c) { CommandType = CommandType.StoredProcedure };
                cmd.Parameters.Add("@type", SqlDbType.Int).Value = 2;
                // The output and return-value parameters are filled only after all of the
                // procedure's results have been read, so they are checked after Fill has finished.
                cmd.Parameters.Add("@count", SqlDbType.Int).Direction = ParameterDirection.Output;
                // The name @ret does not appear in the procedure; SqlClient fills a ReturnValue
                // parameter from the RETURN status whatever it is called.
                cmd.Parameters.Add("@ret", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
                var table = new DataTable();
                new SqlDataAdapter(cmd).Fill(table);
                Assert.Equal(new[] { "b", "c" }, table.Rows.Cast<DataRow>().Select(x => (string)x["title"]));
                Assert.Equal(2, cmd.Parameters["@count"].Value);
                Assert.Equal(0, cmd.Parameters["@ret"].Value);

                // With type 9 there are no rows, so @count is 0 and the procedure reaches RETURN
                // 1; ExecuteNonQuery discards the empty result set and still fills both
                // parameters.
                cmd.Parameters["@type"].Value = 9;
                cmd.ExecuteNonQuery();
                Assert.Equal(0, cmd.Parameters["@count"].Value);
                Assert.Equal(1, cmd.Parameters["@ret"].Value);
            }
        }

        [Fact]
        public void A_rolled_back_transaction_leaves_nothing_and_a_committed_one_stays()
        {
            using (var c = NewDatabase("tx_db"))
            {
                Exec(c, "IF OBJECT_ID('agent') IS NULL CREATE TABLE agent (agent_uuid uniqueidentifier NOT NULL PRIMARY KEY, name nvarchar(50))");
                Exec(c, "DELETE FROM agent");
                // While this transaction is open, commands on c carry tx, as the count query does;
                // after Rollback a command with no transaction is used again.
                var tx = c.BeginTransaction();
                var ins = new SqlCommand("INSERT INTO agent (agent_uuid, name) VALUES (@u, @n)", c, tx);
                ins.Parameters.AddWithValue("@u", Guid.NewGuid());
                ins.Parameters.AddWithValue("@n", "admin");
                Assert.Equal(1, ins.ExecuteNonQuery());
                Assert.Equal(1, new SqlCommand("SELECT COUNT(*) FROM agent", c, tx).ExecuteScalar());
                tx.Rollback();
                Assert.Equal(0, new SqlCommand("SELECT COUNT(*) FROM agent", c).ExecuteScalar());

                tx = c.BeginTransaction();
                // The first transaction has ended, so the same command is pointed at the new one
                // and given a fresh key before it runs again.
                ins.Transaction = tx;
                ins.Parameters["@u"].Value = Guid.NewGuid();
                ins.ExecuteNonQuery();
                tx.Commit();
                Assert.Equal(1, new SqlCommand("SELECT COUNT(*) FROM agent", c).ExecuteScalar());
            }
        }

        [Fact]
        public void Errors_arrive_as_SqlException_with_their_number()
        {
            using (var c = NewDatabase("err_db"))
            {
                // Reading a table that does not exist fails with number 208, and the message names
                // that table.
                var e = Assert.Throws<SqlException>(() => new SqlCommand("SELECT * FROM no_such_table", c).ExecuteReader());
                Assert.Equal(208, e.Number);
                Assert.Contains("no_such_table", e.Message);
                // Severity 16 makes RAISERROR an error; a message given as text rather than a
                // message id carries number 50000, and 'X1' fills the %s.
                e = Assert.Throws<SqlException>(() => new SqlCommand("RAISERROR('Site %s is not licensed', 16, 1, 'X1')", c).ExecuteNonQuery());
                Assert.Equal(50000, e.Number);
                Assert.Equal("Site X1 is not licensed", e.Errors[0].Message);
                Exec(c, "IF OBJECT_ID('k') IS NULL CREATE TABLE k (id int NOT NULL PRIMARY KEY)");
                Exec(c, "DELETE FROM k; INSERT INTO k VALUES (1)");
                // Inserting key 1 a second time breaks the PRIMARY KEY and fails with 2627.
                e = Assert.Throws<SqlException>(() => Exec(c, "INSERT INTO k VALUES (1)"));
                Assert.Equal(2627, e.Number);
            }
            // These run after c is disposed: a wrong password fails the login with 18456, and an
            // unknown Initial Catalog fails with 4060.
            e2(() => new SqlConnection(_f.ConnectionString("master", "wrong")).Open(), 18456);
            e2(() => new SqlConnection(_f.ConnectionString("no_such_db")).Open(), 4060);
        }

        /// <summary>
        /// Runs the action, requires it to throw SqlException, and checks that exception's Number.
        /// </summary>
        static void e2(Action open, int number)
        {
            var e = Assert.Throws<SqlException>(open);
            Assert.Equal(number, e.Number);
        }

        [Fact]
        public void The_schema_loads_and_its_procedures_run_the_statements_they_are_given()
        {
            string script = File.ReadAllText(Path.Combine(_f.Root, "010_pjtConvert", "db", "MCEGold.sql"));
            using (var m = new SqlConnection(_f.ConnectionString("master")))
            {
                m.Open();
                // Dropping schema_db first makes the script run against an empty database, not one
                // left over from an earlier run.
                Exec(m, "IF DB_ID('schema_db') IS NOT NULL DROP DATABASE schema_db");
            }
            using (var c = NewDatabase("schema_db"))
            {
                // GO is a batch separator for client tools rather than T-SQL, so the script is cut
                // at lines that hold only GO (any case, any surrounding whitespace); Multiline
                // makes ^ and $ match at each line, and blank pieces are skipped.
                foreach (var batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase).Where(b => b.Trim().Length > 0))
                    Exec(c, batch);
                int tables = (int)new SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'", c).ExecuteScalar();
                Assert.True(tables > 150, tables + " tables");

                // the schedule audit procedure, with the statements clsDBScheduleQrys builds
                var sched = Guid.NewGuid(); var asset = Guid.NewGuid();
                Exec(c, "INSERT INTO as_schedule (asset_UUID, asset_org_site, user_tag_ident) VALUES ('" + asset + "', 'S1', 'M-1')");
                // @@IDENTITY gives the identity value of the session's last insert, which is the
                // new as_schedule row; Convert.ToInt32 accepts the numeric type it comes back as.
                int id = Convert.ToInt32(new SqlCommand("SELECT @@IDENTITY", c).ExecuteScalar());
                Exec(c, "INSERT INTO asset_on_segment (asset_UUID, segment_UUID, gmt_installed, asset_org_site, segment_site) VALUES ('" + asset + "', NEWID(), GETDATE(), 'S1', 'S1')");
                // Two audits of the same schedule and asset with type codes 1 and 2; the type-2
                // audit has the later gmt_audit.
                Exec(c, "INSERT INTO as_schedule_audit (as_schedule_id, asset_org_site, asset_UUID, gmt_audit, as_sched_audit_type_code) VALUES (" + id + ", 'S1', '" + asset + "', '2024-01-01', 1)");
                Exec(c, "INSERT INTO as_schedule_audit (as_schedule_id, asset_org_site, asset_UUID, gmt_audit, as_sched_audit_type_code) VALUES (" + id + ", 'S1', '" + asset + "', '2024-02-01', 2)");
                var cmd = new SqlCommand("sp_last_as_sched_audits", c) { CommandType = CommandType.StoredProcedure };
                // The first query keeps the latest gmt_audit per schedule, asset and site. The
                // second joins #LastGMTAudit back to as_schedule_audit on that latest time and to
                // as_schedule, so only the newest audit comes out.
                cmd.Parameters.Add("@as_latest_sched_audit", SqlDbType.VarChar, 8000).Value =
                    "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.asset_org_site, as_schedule_audit.asset_UUID, max(gmt_audit) as 'max_gmt_audit', asset_on_segment.segment_site as 'site_code' " +
                    "FROM as_schedule_audit INNER JOIN asset_on_segment ON as_schedule_audit.asset_org_site = asset_on_segment.asset_org_site AND as_schedule_audit.asset_UUID = asset_on_segment.asset_UUID " +
                    "GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.asset_UUID, as_schedule_audit.asset_org_site, asset_on_segment.segment_site";
                cmd.Parameters.Add("@as_latest_sched_audit_result", SqlDbType.VarChar, 8000).Value =
                    "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_type_code, as_schedule.user_tag_ident, #LastGMTAudit.max_gmt_audit " +
                    "FROM #LastGMTAudit INNER JOIN as_schedule_audit ON #LastGMTAudit.as_schedule_id = as_schedule_audit.as_schedule_id AND #LastGMTAudit.max_gmt_audit = as_schedule_audit.gmt_audit " +
                    "INNER JOIN as_schedule ON as_schedule_audit.as_schedule_id = as_schedule.as_schedule_id AND as_schedule_audit.asset_org_site COLLATE Latin1_General_CI_AS = as_schedule.asset_org_site " +
                    "And as_schedule_audit.asset_UUID = dbo.as_schedule.asset_UUID";
                var ds = new DataSet();
                // Naming the table in Fill lets it be looked up by that name below.
                new SqlDataAdapter(cmd).Fill(ds, "sp_last_as_sched_audits");
                // Single() fails the test unless exactly one row came back, and here that row is
                // the type-2 audit.
                var row = ds.Tables["sp_last_as_sched_audits"].Rows.Cast<DataRow>().Single();
                Assert.Equal(2, row["as_sched_audit_type_code"]);
                Assert.Equal(new DateTime(2024, 2, 1), row["max_gmt_audit"]);
            }

            // the default database built from the same script attaches as SQL Server attaches an mdf
            string copy = Path.Combine(Path.GetTempPath(), "attach-" + Guid.NewGuid().ToString("N") + ".mdf");
            // The attach is made from a copy with a unique name in the temp folder, so each run
            // attaches a fresh file.
            File.Copy(Path.Combine(_f.Root, "install", "DataSync", "db", "default", "default.mdf"), copy);
            using (var m = new SqlConnection(_f.ConnectionString("master")))
            {
                m.Open();
                // FOR ATTACH with only the data file builds the database from that file instead of
                // creating an empty one.
                Exec(m, "CREATE DATABASE [MCEGold_Local] ON (FILENAME = N'" + copy + "') FOR ATTACH");
                // USE master runs in the same batch as the lookup, and the database name is passed
                // as a parameter.
                Assert.Equal(1, new SqlCommand("USE master SELECT Count(*) FROM sys.databases WHERE [name]=@db_name", m) { Parameters = { new SqlParameter("@db_name", "MCEGold_Local") } }.ExecuteScalar());
                // The three-part name reads the attached database's site table without switching
                // the connection; the file is expected to hold no sites.
                Assert.Equal(0, new SqlCommand("SELECT COUNT(*) FROM MCEGold_Local.dbo.site", m).ExecuteScalar());
                // Detaching releases the name MCEGold_Local, so the next run can attach under it
                // again.
                Exec(m, "EXEC sp_detach_db 'MCEGold_Local'");
            }
        }
    }
}
