using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using System.Xml.Linq;
using SqlServerStandIn;
using Xunit;
using belmemex.util;

namespace ProcessLayer.Tests
{
    /// <summary>
    /// The components as the main program's ComponentInitialization loads them: the rows of the registry source
    /// (016_UI/Req/mcegold.xml) for PDL, Alert Alarm, CalcFaultZone and ProcessLayer, Assembly.LoadFrom + CreateInstance from the
    /// program folder, "PDL" set up first and given the connection the login hands it (a database on the SQL Server
    /// stand-in with the schema), then every other component gets setUiRef, setpdoRef, setReportRef and setLocation.
    /// This class plays the main window handed to them (getComponentRef).
    /// </summary>
    public sealed class ProgramComponents : IDisposable
    {
        public static readonly string ProgramFolder = Path.GetFullPath(Path.Combine(
            Path.GetDirectoryName(new Uri(typeof(ProgramComponents).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"));
        public const string Database = "processlayer_tests";
        static readonly string[] Loaded = { "PDL", "Alert Alarm", "CalcFaultZone", "ProcessLayer" };

        readonly StandInFixture _server = new StandInFixture();
        readonly Dictionary<string, object> _components = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public ProgramComponents()
        {
            _server.CreateDatabaseWithSchema(Database);
            var registry = XDocument.Load(Path.Combine(_server.Root, "016_UI", "Req", "mcegold.xml"));
            foreach (var row in registry.Root.Elements("assembly"))
            {
                string name = (string)row.Element("ComponentName");
                if (Array.IndexOf(Loaded, name) < 0) continue;
                var asm = Assembly.LoadFrom(Path.Combine(ProgramFolder, (string)row.Element("ServiceLocation")));
                _components.Add(name, Activator.CreateInstance(asm.GetType((string)row.Element("ClassName"), true)));
            }
            dynamic pdl = _components["PDL"];
            pdl.setLocation = ProgramFolder;
            pdl.inititializePDO(pdl_location: ProgramFolder);
            object main_window = this;
            pdl.setMCEGoldRef(ref main_window);
            // What the login hands the data layer: the mode and the SQL connection.
            pdl.inititializePDO(AppMode.NetworkDesktop, null, null, ProgramFolder,
                new ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", Database,
                                    false, _server.Port.ToString(), "", ConnectionToken.security_mode.None, null, null, 0, 15));
            foreach (var pair in _components)
            {
                if (pair.Key == "PDL") continue;
                Late(pair.Value, "setUiRef", BindingFlags.InvokeMethod, this);
                Late(pair.Value, "setpdoRef", BindingFlags.InvokeMethod, (object)pdl);
                Late(pair.Value, "setReportRef", BindingFlags.SetProperty, getComponentRef("Report"));
                Late(pair.Value, "setLocation", BindingFlags.SetProperty, ProgramFolder);
            }
        }

        /// <summary>A call as the main program's Visual Basic late binding makes it: by name, whatever its case.</summary>
        static void Late(object target, string name, BindingFlags kind, params object[] args) =>
            target.GetType().InvokeMember(name, kind | BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, null, target, args);

        public object getComponentRef(string name)
        {
            _components.TryGetValue(name, out object component);
            return component;
        }

        public string getComponentAssemblyLocation(string name) => ProgramFolder;

        public dynamic Pdl => _components["PDL"];
        public int Port => _server.Port;
        public dynamic ProcessLayer => _components["ProcessLayer"];

        public void Exec(string sql, params object[] values)
        {
            using (var c = new SqlConnection(_server.ConnectionString(Database)))
            using (var cmd = new SqlCommand(sql, c))
            {
                c.Open();
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose() => _server.Dispose();
    }

    [CollectionDefinition("program")]
    public class ProgramCollection : ICollectionFixture<ProgramComponents> { }
}
