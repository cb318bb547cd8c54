// Stand-in for the Rssdp package's device classes (see SsdpDeviceLocator.cs): a device found by a search,
// and the device its UPnP description XML (urn:schemas-upnp-org:device-1-0) describes.
using System;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace Rssdp
{
    /// <summary>One answer to a search: the device's unique service name and where its description is.</summary>
    public class DiscoveredSsdpDevice
    {
        public string Usn { get; set; }
        public Uri DescriptionLocation { get; set; }

        /// <summary>Reads the device's description from DescriptionLocation.</summary>
        public async Task<SsdpDevice> GetDeviceInfo()
        {
            string xml;
            using (var client = new WebClient())
            {
                client.Proxy = null; // the device answers on the local network
                xml = await client.DownloadStringTaskAsync(DescriptionLocation).ConfigureAwait(false);
            }
            return new SsdpRootDevice(DescriptionLocation, xml);
        }
    }

    /// <summary>A device as its description names it.</summary>
    public class SsdpDevice
    {
        public string FriendlyName { get; set; }
        public string Manufacturer { get; set; }
        public string ModelName { get; set; }
        public string ModelNumber { get; set; }
        public string SerialNumber { get; set; }
        /// <summary>The UDN without its "uuid:" prefix.</summary>
        public string Uuid { get; set; }
        public Uri PresentationUrl { get; set; }

        internal SsdpRootDevice RootDevice { get; set; }

        public SsdpRootDevice ToRootDevice()
        {
            return RootDevice;
        }

        internal static string Child(XElement parent, string name)
        {
            XElement element = parent == null ? null : parent.Elements().FirstOrDefault(e => e.Name.LocalName == name);
            return element == null ? null : element.Value.Trim();
        }
    }

    /// <summary>The top device of a description; UrlBase is its URLBase, or the address of the description when it has none.</summary>
    public class SsdpRootDevice : SsdpDevice
    {
        public Uri Location { get; set; }
        public Uri UrlBase { get; set; }

        public SsdpRootDevice(Uri location, string description_xml)
        {
            Location = location;
            RootDevice = this;
            XElement root = XDocument.Parse(description_xml).Root;
            string url_base = Child(root, "URLBase");
            UrlBase = string.IsNullOrEmpty(url_base) ? new Uri(location, "/") : new Uri(url_base);
            XElement device = root.Elements().FirstOrDefault(e => e.Name.LocalName == "device");
            FriendlyName = Child(device, "friendlyName");
            Manufacturer = Child(device, "manufacturer");
            ModelName = Child(device, "modelName");
            ModelNumber = Child(device, "modelNumber");
            SerialNumber = Child(device, "serialNumber");
            string udn = Child(device, "UDN");
            Uuid = udn != null && udn.StartsWith("uuid:", StringComparison.OrdinalIgnoreCase) ? udn.Substring(5) : udn;
            string presentation = Child(device, "presentationURL");
            if (!string.IsNullOrEmpty(presentation))
                PresentationUrl = new Uri(UrlBase, presentation);
        }
    }
}
