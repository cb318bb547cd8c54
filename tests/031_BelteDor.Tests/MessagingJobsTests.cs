/*
 * Seeds one message for an asset straight into the analyst database through AnalystFixture, then
 * reads it back through MessagesBL in three chained steps. The first step lists the asset's
 * messages. The second reads one message by the UUID taken from that list. The third reads the
 * attachment by its numeric id.
 */
using System;
using System.Linq;
using System.Text;
using BelteDor.Messaging;
using Xunit;
using ZenroLin;
using ZenroLin.AgentInfo;
using ZenroLin.SiteInfo;

namespace BelteDor.Tests
{
    /// <summary>
    /// The messages of the Analyst GUI (asset message list, one message, an attachment) through
    /// MessagesBL over MessagesDAL over the data layer, built as 016 StartAnalystGUI builds it.
    /// </summary>
    [Collection("analyst")]
    public class MessagingJobsTests
    {
        readonly AnalystFixture _f;

        public MessagingJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void AssetMessagesAreListedAndOneIsReadWithItsAttachment()
        {
            // MessagesBL gets agent and site info for site S1, the same site that the asset and
            // the link row below use.
            var messages = new MessagesBL(new LantaNor.Messaging.MessagesDAL(), new CurrentAgentInfo("S1", Guid.NewGuid().ToString()), new CurrentSiteInfo("S1"));
            string asset = _f.AddAsset("S1", "Pump 7");
            string agent = _f.AddAgent("jdoe", "John", "Doe");
            string msg = Guid.NewGuid().ToString().ToUpper();
            // The body is stored as ASCII bytes in data_value and is expected back as text in
            // Contents; msg_type_id 1 is the type the list reports as "Diagnostic".
            _f.Exec("INSERT INTO messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code) VALUES (@p0, '2024-05-06 07:08:09', 1, @p1, 1, @p2, 'Bearing noise', 1)",
                msg, agent, Encoding.ASCII.GetBytes("Noise at the drive end."));
            // This link row is what ties the message to the asset; without it GetAssetMessages
            // returns no rows and Assert.Single fails.
            _f.Exec("INSERT INTO asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) VALUES (@p0, @p1, 'S1', 1)", asset, msg);
            // The attachment id is fixed at 41, so the blob read further down can pass it as the
            // string "41".
            _f.Exec("INSERT INTO msg_blob_data (msg_UUID, msg_blob_data_id, name, extension, image_data, gmt_created, rstat_type_code, lc_IsPending) VALUES (@p0, 41, 'photo', 'png', @p1, '2024-05-06 07:08:10', 1, 0)",
                msg, new byte[] { 1, 2, 3 });

            var list = messages.GetAssetMessages(asset, "S1", "");
            var listed = Assert.Single(list);
            Assert.Equal("Bearing noise", listed.Subject);
            Assert.Equal("Diagnostic", listed.MessageTypeName);
            Assert.Equal("Pump 7", listed.AssetName);
            Assert.Equal("Doe", listed.AgentLastName);

            // The UUID comes from the listed row rather than from msg, so this checks that the
            // list hands back an id GetMessage accepts.
            var message = messages.GetMessage(listed.MessageUUId);
            Assert.Equal("Noise at the drive end.", message.Contents);
            // The agent id is upper-cased before comparing, so a lower-case UUID from the data
            // layer still matches.
            Assert.Equal(agent, message.AgentId.ToUpper());
            Assert.Equal("S1", message.SegmentSite);

            var blob = messages.GetMessageBlobData("41");
            Assert.Equal("photo", blob.FileName);
            Assert.Equal(new byte[] { 1, 2, 3 }, blob.BlobData);
        }
    }
}
