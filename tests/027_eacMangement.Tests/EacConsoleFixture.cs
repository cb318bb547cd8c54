using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using belmemex.util;
using SqlServerStandIn;

namespace eacMangement.Tests
{
    /// <summary>
    /// An EAC box as the console finds it: its local database on the SQL Server stand-in (the program's schema, one EAC
    /// with two EAMs, one SCM and two tasks), its settings file config.dbc (local connection, SignalR address of the hub
    /// stand-in), named in config.xml beside the program, and the hub stand-in (out/SignalRHub) running.
    /// </summary>
    public sealed class EacConsoleFixture : IDisposable
    {
        public const string Database = "eac_local";
        public const string EacUuid = "5a3c8a5e-0d55-4c1b-9a59-5f1d3f0c0001";
        public const string Eam1 = "5a3c8a5e-0d55-4c1b-9a59-5f1d3f0c0011";
        public const string Eam2 = "5a3c8a5e-0d55-4c1b-9a59-5f1d3f0c0012";
        public readonly StandInFixture Sql = new StandInFixture();
        public readonly string HubUrl;
        public readonly string Folder;
        readonly Process _hub;

        public EacConsoleFixture()
        {
            Sql.CreateDatabaseWithSchema(Database);
            using (var c = new SqlConnection(Sql.ConnectionString(Database)))
            {
                c.Open();
                Exec(c, "insert into site (site_code, user_tag_ident) values ('S1', 'North Plant')");
                Exec(c, "insert into eac_on_site (eac_UUID, site_code) values (@eac, 'S1')", "@eac", EacUuid);
                Exec(c, "insert into eam (UUID, user_tag_ident, serial) values (@id, 'EAM Pump', 'SN1')", "@id", Eam1);
                Exec(c, "insert into eam (UUID, user_tag_ident, serial) values (@id, 'EAM Fan', 'SN2')", "@id", Eam2);
                Exec(c, "insert into eam_on_eac (eam_UUID, eac_uuid) values (@id, @eac)", "@id", Eam1, "@eac", EacUuid);
                Exec(c, "insert into eam_on_eac (eam_UUID, eac_uuid) values (@id, @eac)", "@id", Eam2, "@eac", EacUuid);
                Exec(c, "insert into scm_on_eam (scm_serial_number, eam_UUID) values ('SCM-77', @id)", "@id", Eam1);
                Exec(c, "insert into eac_task_queue (task_uuid, eam_uuid, gmt_request_time, eam_action_type, priority, completed) values (@t, @id, '2026-01-02T10:00:00', '6', '1', '0')", "@t", Guid.NewGuid().ToString(), "@id", Eam1);
                Exec(c, "insert into eac_task_queue (task_uuid, eam_uuid, gmt_request_time, eam_action_type, priority, completed) values (@t, @id, '2026-01-03T10:00:00', '', '1', '1')", "@t", Guid.NewGuid().ToString(), "@id", Eam2);
            }

            _hub = StandInProcess.Start("SignalR hub", Path.Combine(Sql.Root, "out", "SignalRHub", "SignalRHub.dll"), "", out int port);
            HubUrl = "http://127.0.0.1:" + port + "/";

            Folder = Path.Combine(Path.GetTempPath(), "eacconsole_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Folder);
            string dbc_path = Path.Combine(Folder, "config.dbc");
            var dbc = new eacDefinitions.dbcClass(dbc_path);
            // The local connection is saved with usePort "1" (the server's own port, no port of its own): the stand-in's
            // port goes in the server name, as SQL Server takes it ("server,port").
            dbc.LocalConnection = new ConnectionToken("1", "sa", StandInFixture.Password, "127.0.0.1," + Sql.Port, Database, "1", "", Database);
            dbc.NetWorkConnection = new ConnectionToken("1", "sa", StandInFixture.Password, "127.0.0.1", "mcegold_ft", "0", Sql.Port.ToString(), "Main");
            dbc.signalR = new eacDefinitions.signalR("hub", HubUrl);
            dbc.Bus = new eacDefinitions.eacBus("mcegold-to-eac", "eac-to-mcegold", "Endpoint=sb://127.0.0.1/");
            dbc.eacInfo = new eacDefinitions.eacObject("Plant EAC", "42", EacUuid, "BOARD-1", true);
            string error = "";
            if (!dbc.saveFile(dbc_path, ref error)) throw new InvalidOperationException(error);
            WriteConfig(dbc_path);
        }

        /// <summary>config.xml, which names the DBC the console uses (beside the program; here in the fixture's folder).</summary>
        void WriteConfig(string dbc_path)
        {
            var config = new System.Data.DataSet("interface");
            var table = config.Tables.Add("dbc_output_paths");
            table.Columns.Add("path");
            table.Rows.Add(dbc_path);
            config.WriteXml(Path.Combine(Folder, "config.xml"));
        }

        /// <summary>
        /// The console's main window, built by its constructor's own steps in their order, with its start folder's
        /// config.xml taken from the fixture's folder (Application.StartupPath is the test host's here). The tree's icons,
        /// read from Req\icons under the start folder, are left out (setTreeViewImageList): the tree shows no images.
        /// </summary>
        public mainForm NewConsole()
        {
            var form = (mainForm)FormatterServices.GetUninitializedObject(typeof(mainForm));
            typeof(Form).GetConstructor(Type.EmptyTypes).Invoke(form, null);
            Set(form, "_signalRURL", "http://localhost:1338/");
            Set(form, "_signalRProcName", "SignalRSelfHost");
            Set(form, "_signalREXEFilePath", "");
            Set(form, "_eacWinServName", "EAC Service");
            Set(form, "_EACEXEFilePath", "");
            Set(form, "_dbcFileName", "config.dbc");
            Set(form, "_dbcPath", "");
            Set(form, "_configFilepath", Path.Combine(Folder, "config.xml"));
            Set(form, "_configDS", new System.Data.DataSet());
            Set(form, "_colorLocalTB", System.Drawing.Color.Cyan);
            Set(form, "_colorExternalTB", System.Drawing.Color.LawnGreen);
            foreach (string step in new[] { "InitializeComponent", "setOtherEXEFileLocations", "loadConfigDataSet", "setDBCConnPath",
                                            "initSignalRConnection", "setWinServController", "buildClientListCBWithInterfaces", "buildTreeview" })
            {
                typeof(mainForm).GetMethod(step, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, Type.EmptyTypes, null).Invoke(form, null);
            }
            Set(form, "_formInitialized", true);
            typeof(mainForm).GetMethod("startAndConnectToSignalR", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, null);
            return form;
        }

        static void Set(object o, string name, object value) =>
            typeof(mainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).SetValue(o, value);

        static void Exec(SqlConnection c, string sql, params string[] parameters)
        {
            using (var cmd = new SqlCommand(sql, c))
            {
                for (int i = 0; i < parameters.Length; i += 2) cmd.Parameters.AddWithValue(parameters[i], parameters[i + 1]);
                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            StandInProcess.Stop(_hub, Folder);
            Sql.Dispose();
        }
    }
}
