// Stand-in for the Rssdp package's SSDP client (SsdpDeviceLocator, DiscoveredSsdpDevice, SsdpDevice,
// SsdpRootDevice), written from 003_EAMDetectionLib's calls: a real M-SEARCH to 239.255.255.250:1900
// sent from the given local address, the LOCATION and USN headers of the answers, and an HTTP GET of
// each device's UPnP description XML.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace Rssdp
{
    /// <summary>Searches the network for SSDP devices from one local address.</summary>
    public class SsdpDeviceLocator : IDisposable
    {
        private const string MulticastAddress = "239.255.255.250";
        private const int MulticastPort = 1900;
        private const int MaxWaitSeconds = 1;
        private static readonly TimeSpan SearchWaitTime = TimeSpan.FromSeconds(MaxWaitSeconds + 1);

        private readonly IPAddress _localIp;
        private Socket _socket;

        public SsdpDeviceLocator(string localIpAddress)
        {
            _localIp = IPAddress.Parse(localIpAddress);
        }

        /// <summary>Sends one search for all devices and gathers the answers that come within the wait time.</summary>
        public Task<IEnumerable<DiscoveredSsdpDevice>> SearchAsync()
        {
            return Task.Run(() => Search());
        }

        private IEnumerable<DiscoveredSsdpDevice> Search()
        {
            var found = new List<DiscoveredSsdpDevice>();
            var seen = new HashSet<string>();
            _socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
            _socket.Bind(new IPEndPoint(_localIp, 0));
            _socket.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, _localIp.GetAddressBytes());
            string request = "M-SEARCH * HTTP/1.1\r\n" +
                             "HOST: " + MulticastAddress + ":" + MulticastPort + "\r\n" +
                             "MAN: \"ssdp:discover\"\r\n" +
                             "MX: " + MaxWaitSeconds + "\r\n" +
                             "ST: ssdp:all\r\n\r\n";
            _socket.SendTo(Encoding.ASCII.GetBytes(request), new IPEndPoint(IPAddress.Parse(MulticastAddress), MulticastPort));

            DateTime deadline = DateTime.UtcNow + SearchWaitTime;
            byte[] buffer = new byte[8192];
            while (true)
            {
                int wait = (int)(deadline - DateTime.UtcNow).TotalMilliseconds;
                if (wait <= 0) break;
                _socket.ReceiveTimeout = wait;
                int length;
                try
                {
                    EndPoint from = new IPEndPoint(IPAddress.Any, 0);
                    length = _socket.ReceiveFrom(buffer, ref from);
                }
                catch (SocketException)
                {
                    break; // the wait time is over
                }
                DiscoveredSsdpDevice device = ParseResponse(Encoding.UTF8.GetString(buffer, 0, length));
                if (device != null && seen.Add(device.Usn + " " + device.DescriptionLocation))
                    found.Add(device);
            }
            return found;
        }

        /// <summary>An answer "HTTP/1.1 200 OK" with a LOCATION; null for anything else.</summary>
        private static DiscoveredSsdpDevice ParseResponse(string response)
        {
            string[] lines = response.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None);
            if (lines.Length == 0 || !lines[0].StartsWith("HTTP/", StringComparison.OrdinalIgnoreCase) || !lines[0].Contains(" 200"))
                return null;
            var headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 1; i < lines.Length; i++)
            {
                int colon = lines[i].IndexOf(':');
                if (colon > 0)
                    headers[lines[i].Substring(0, colon).Trim()] = lines[i].Substring(colon + 1).Trim();
            }
            string location;
            Uri uri;
            if (!headers.TryGetValue("LOCATION", out location) || !Uri.TryCreate(location, UriKind.Absolute, out uri))
                return null;
            string usn;
            headers.TryGetValue("USN", out usn);
            return new DiscoveredSsdpDevice { Usn = usn ?? "", DescriptionLocation = uri };
        }

        public void Dispose()
        {
            if (_socket != null)
            {
                _socket.Close();
                _socket = null;
            }
        }
    }
}
