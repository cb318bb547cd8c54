/*
 * Round-trips BOD messages: a bodInterface is built from header fields and a noun, getJsonString
 * serializes it, and a second bodInterface parsed from that string must report the same values.
 * The theory runs with compression on and off and also checks that the compression flag survives.
 * The other tests cover a compressed noun given as a whole JSON object, and a noun message built
 * with getJSonMessageStringFormat and read back through getNounMessage.
 */
using Xunit;

namespace eacDefinitions.Tests
{
    /// <summary>
    /// A BOD message as the asset and account managers build it for the bus (getJsonString) and as
    /// the receiver reads it back (new bodInterface(bus_message)).
    /// </summary>
    public class BodMessageTests
    {
        private static bodInterface SendAndReceive(bool compress)
        {
            // The argument positions follow from the asserts: interface name first, release ID
            // second, sender fourth and receiver sixth. The noun is a bare JSON property fragment
            // here.
            var sent = new bodInterface("syncTasks", "9.0", "1.0", "agent-1", "", "eac-7", "", "", "",
                "\"message\" : \"sync status\"", compress);
            // The flag is checked on the sender first, so the later check on the received copy
            // shows it came through serialization.
            Assert.Equal(compress, sent.isDataCompressed);
            return new bodInterface(sent.getJsonString);
        }

        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void MessageIsReadBackWithItsHeaderAndNoun(bool compress)
        {
            var received = SendAndReceive(compress);

            Assert.Equal(compress, received.isDataCompressed);
            Assert.Equal("syncTasks", received.getInterfaceName);
            // The verb and noun are split out of the camel-case interface name, so "syncTasks"
            // gives "sync" and "tasks".
            Assert.Equal("sync", received.getVerbName);
            Assert.Equal("tasks", received.getNounName);
            Assert.Equal("agent-1", received.getSenderID());
            Assert.Equal("eac-7", received.getReceiverID());
            Assert.Equal("9.0", received.getReleaseID());
            Assert.Equal("sync status", received.getPropertyValue("message"));
        }

        [Fact]
        public void CompressedObjectNounIsReadBack()
        {
            // This noun is a complete JSON object rather than a property fragment, and it is sent
            // compressed.
            var sent = new bodInterface("getEamState", "9.0", "1.0", "agent-1", "", "eac-7", "", "", "",
                "{\"eam_uuid\": \"eam-3\", \"state\": \"idle\"}", true);
            var received = new bodInterface(sent.getJsonString);

            Assert.Equal("eac-7", received.getReceiverID());
            Assert.Equal("eam-3", received.getPropertyValue("eam_uuid"));
        }

        [Fact]
        public void NounMessageFieldsAreRead()
        {
            string noun = bodInterface.getJSonMessageStringFormat(false, "E12", "no eam", "offline");
            // This two-argument constructor takes only an interface name and a noun.
            var received = new bodInterface(new bodInterface("processRemoveEAM", noun).getJsonString);

            // success starts at -1, so reading 0 shows the call wrote it. The false passed to the
            // format maps to 0.
            int success = -1; string code = "", text = "", details = "";
            received.getNounMessage(ref success, ref code, ref text, ref details);
            Assert.Equal(0, success);
            Assert.Equal("E12", code);
            Assert.Equal("no eam", text);
            Assert.Equal("offline", details);
        }
    }
}
