/*
 * Writes a known settings document as mcegold.dbc with each of the shared library's encoded
 * writers. It checks that DBCFile, given only the folder, decodes the document into a server
 * token, a local-server login, the application mode, the practice flag and the last selection.
 * Each test instance gets its own temporary folder, created in the constructor and deleted in
 * Dispose.
 */
using System;
using System.IO;
using belmemex.util;
using Xunit;

namespace MiscVb.Tests
{
    /// <summary>
    /// The client settings file mcegold.dbc, written encoded by the shared library's writers (the
    /// Unicode layout the build writes, and the older ASCII one), read by MiscVb.DBCFile.
    /// </summary>
    public class DBCFileTests : IDisposable
    {
        /// <summary>
        /// usePort 1 with port 14330 is expected back as "server,port" in the connection string,
        /// and application mode 4 as NetworkDesktop.
        /// </summary>
        private const string Settings =
            "<NewDataSet>" +
            "<connectstring><alias>Main</alias><isSQL>1</isSQL><userid>sa</userid><password>pw</password>" +
            "<server>127.0.0.1</server><database>mcegold</database><usePort>1</usePort><port>14330</port><security>0</security></connectstring>" +
            "<localserver><server>127.0.0.1,14330</server><database>mcegold_ft</database><userid>sa</userid><password>local</password></localserver>" +
            "<lastselection><username>Administrator</username><databasealias>Main</databasealias></lastselection>" +
            "<application><mode>4</mode><isPractice>1</isPractice></application>" +
            "</NewDataSet>";

        private readonly string _dir = Path.Combine(Path.GetTempPath(), "miscvb_" + Guid.NewGuid().ToString("N"));

        public DBCFileTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void SettingsWrittenByTheSharedWriterAreRead(bool unicode)
        {
            // Copied to a local because both writers take the text by ref.
            string xml = Settings;
            string path = Path.Combine(_dir, "mcegold.dbc");
            // The same document goes through the Unicode writer and then the ASCII writer, so
            // DBCFile must read both layouts.
            Assert.True(unicode ? General.WriteUnicodeEncodedXmlFile(ref xml, path) : General.WriteEncodedXMLFile(ref xml, path));

            var dbc = new DBCFile(_dir);

            ConnectionToken server = dbc.DBServerConnectionToken();
            Assert.Equal(ConnectionToken.connectionType.SQL_Authentication, server.connectMode);
            Assert.Equal("Main", server.ConnectionAlias);
            // StartsWith, so whatever the token appends after the password is not checked.
            Assert.StartsWith("data source=127.0.0.1,14330;initial catalog=mcegold;uid=sa;password=pw;", server.GetSqlAuthenticationConnectionString());

            ConnectionToken local = dbc.GetLocalServerLogin(AppMode.FieldTesterLocal);
            Assert.Equal("127.0.0.1,14330", local.Server);
            Assert.Equal("mcegold_ft", local.Database);
            Assert.Equal("local", local.Password);

            Assert.Equal(AppMode.NetworkDesktop, dbc.AppMode);
            Assert.True(dbc.isPractice);
            Assert.Equal("Administrator", dbc.SelectedUsername);
            Assert.Equal("Main", dbc.SelectedAlias);
        }

        [Fact]
        public void LocalServerLogin_TakesTheCredentialsOfTheMatchedDatabase()
        {
            // A second localserver row goes ahead of the original, yet the expected login is still
            // the original's database, user and password, so the choice is not simply the first
            // row.
            string xml = Settings.Replace("<localserver>", "<localserver><server>etc-pc</server><database>mcegold_local</database><userid>etc</userid><password>etcpw</password></localserver><localserver>");
            string path = Path.Combine(_dir, "mcegold.dbc");
            Assert.True(General.WriteUnicodeEncodedXmlFile(ref xml, path));

            ConnectionToken local = new DBCFile(_dir).GetLocalServerLogin(AppMode.FieldTesterLocal);
            Assert.Equal("mcegold_ft", local.Database);
            Assert.Equal("sa", local.Login);
            Assert.Equal("local", local.Password);
        }
    }
}
