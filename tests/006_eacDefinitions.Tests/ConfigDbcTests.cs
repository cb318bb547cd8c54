/*
 * Saves a config.dbc with all five sections (local connection, network connection, SignalR, bus
 * and EAC info) into a fresh temp folder through saveFile. It then loads the file with a new
 * dbcClass on the same path and checks a value from each section. The folder is deleted in
 * finally, whether or not the asserts pass.
 */
using System.IO;
using belmemex.util;
using Xunit;

namespace eacDefinitions.Tests
{
    /// <summary>The EAC's settings file config.dbc written by saveFile and read by the constructor, as the EAC manager loads it.</summary>
    public class ConfigDbcTests
    {
        [Fact]
        public void SavedSettingsAreLoadedBack()
        {
            // A GUID-named folder keeps concurrent runs from sharing or deleting each other's
            // file.
            string dir = Path.Combine(Path.GetTempPath(), "eacdbc_" + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, "config.dbc");
            try
            {
                var dbc = new dbcClass(path);
                dbc.LocalConnection = new ConnectionToken("1", "sa", "pw", "127.0.0.1", "eac_local", "1", "", "eac_local");
                // This token's "0" flag and URL come back as JSON connect mode with useDynamicPort
                // false.
                dbc.NetWorkConnection = new ConnectionToken("2", "agent", "secret", "http://127.0.0.1:8095/api", "", "0", "8095", "Main");
                dbc.signalR = new signalR("hub", "http://127.0.0.1:5000/signalr");
                dbc.Bus = new eacBus("to_server", "to_eac", "sb://127.0.0.1/");
                dbc.eacInfo = new eacObject("Plant EAC", "42", "eac-uuid-1", "BOARD-1", true);
                string error = "";
                // saveFile reports failure through error, which becomes the assertion's message.
                Assert.True(dbc.saveFile(path, ref error), error);

                var loaded = new dbcClass(path);
                Assert.Equal("http://127.0.0.1:5000/signalr", loaded.signalR.ADDRESS);
                Assert.Equal("to_eac", loaded.Bus.RECEIVER_TOPIC);
                Assert.Equal("eac-uuid-1", loaded.eacInfo.UUID);
                Assert.Equal("BOARD-1", loaded.eacInfo.MOTHERBOARD_SERIAL);
                Assert.True(loaded.eacInfo.ONPREM);
                Assert.Equal(ConnectionToken.connectionType.JSON, loaded.NetWorkConnection.connectMode);
                Assert.Equal("http://127.0.0.1:8095/api", loaded.NetWorkConnection.URL);
                Assert.False(loaded.NetWorkConnection.useDynamicPort);
                Assert.Equal("eac_local", loaded.LocalConnection.Database);
                // The connection string built from the loaded token carries the database name as
                // its initial catalog.
                Assert.Contains("initial catalog=eac_local", loaded.LocalConnection.GetSqlAuthenticationConnectionString());
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
