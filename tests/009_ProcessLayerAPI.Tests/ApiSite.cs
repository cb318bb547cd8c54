using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Net.Http;
using System.Web.Http;
using SqlServerStandIn;
using Xunit;
using belmemex.util;

namespace ProcessLayerAPI.Tests
{
    /// <summary>
    /// The Web API as its start (Global.asax) sets it up: the settings of a site folder's bin\files (refObjects), then
    /// WebApiConfig.Register, served by Web API's in-memory server. The site folder is a copy of the built one's
    /// bin\files (install/ProcessLayerAPI), with the settings file's connection pointed at a database on the SQL Server
    /// stand-in and written by the program's own writer; the components are loaded from the built site's bin.
    /// </summary>
    public sealed class ApiSite : IDisposable
    {
        public static readonly string SiteFolder = Path.GetFullPath(Path.Combine(
            Path.GetDirectoryName(new Uri(typeof(ApiSite).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "ProcessLayerAPI"));
        public const string Database = "processlayerapi_tests";

        readonly StandInFixture _server = new StandInFixture();
        public readonly string Root = Path.Combine(Path.GetTempPath(), "processlayerapi-" + Guid.NewGuid().ToString("N"));
        public readonly HttpClient Client;

        public ApiSite()
        {
            _server.CreateDatabaseWithSchema(Database);
            string files = Path.Combine(Root, "bin", "files"), built = Path.Combine(SiteFolder, "bin", "files");
            Directory.CreateDirectory(files);
            File.Copy(Path.Combine(built, "regFile.xml"), Path.Combine(files, "regFile.xml"));
            File.Copy(Path.Combine(built, "comp_List.xml"), Path.Combine(files, "comp_List.xml"));
            var settings = new DataSet();
            Assert.True(General.GetUnicodeEncodedXMLFile(Path.Combine(built, "mcegold.dbc"), ref settings));
            foreach (string table in new[] { "connectString", "tsd_connect_string" })
            {
                settings.Tables[table].Rows[0]["port"] = _server.Port.ToString();
                settings.Tables[table].Rows[0]["database"] = Database;
            }
            string xml = settings.GetXml();
            Assert.True(General.WriteUnicodeEncodedXmlFile(ref xml, Path.Combine(files, "mcegold.dbc")));

            refObjects.initializeRefObjects(Root);
            var config = new HttpConfiguration();
            WebApiConfig.Register(config);
            config.EnsureInitialized();
            Client = new HttpClient(new HttpServer(config)) { BaseAddress = new Uri("http://processlayer.localhost/") };
        }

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

        public void Dispose()
        {
            Client.Dispose();
            _server.Dispose();
            try { Directory.Delete(Root, true); } catch (IOException) { }
        }
    }

    [CollectionDefinition("site")]
    public class SiteCollection : ICollectionFixture<ApiSite> { }
}
