using Xunit;

namespace EAMDetectionLib.Tests
{
    /// <summary>EAMs found by an SSDP search from this machine's loopback address, as GetEAMsOnNetwork is called with the addresses to search.</summary>
    public class EAMDetectionTests
    {
        [Fact]
        public void AnEamAnnouncedOnThisMachineIsFoundAndOtherDevicesAreLeftOut()
        {
            using (var responder = new SsdpResponder(
                new[] { "eam-0001", "EAM-300", "SN-42" },
                new[] { "tv-0002", "MediaRenderer", "SN-99" }))
            {
                var found = new EAMDetection().GetEAMsOnNetwork(true, "127.0.0.1");

                var eam = Assert.Single(found);
                Assert.Equal("EAM-300", eam.ModelName);
                // Ip is compared with the responder's BaseUrl, so this field carries the
                // description's base URL rather than a bare address.
                Assert.Equal(responder.BaseUrl, eam.Ip);
                Assert.Equal("SN-42", eam.SerialNumber);
                Assert.Equal("eam-0001", eam.UUID);
                Assert.Equal("7", eam.ModelNumber);
                Assert.Equal("Bench", eam.Manufacturer);
                // The description gives presentationURL as the relative "/index.html", so this
                // value is that path resolved against the base URL.
                Assert.Equal(responder.BaseUrl + "index.html", eam.PresentationURL);
            }
        }

        [Fact]
        public void AnEamIsStillFoundWhenAnotherDeviceDoesNotServeItsDescription()
        {
            using (var responder = new SsdpResponder(
                new[] { "nas-0003", null, "SN-7" },
                new[] { "eam-0001", "EAM-300", "SN-42" }))
            {
                var found = new EAMDetection().GetEAMsOnNetwork(true, "127.0.0.1");

                Assert.Equal("SN-42", Assert.Single(found).SerialNumber);
            }
        }
    }
}
