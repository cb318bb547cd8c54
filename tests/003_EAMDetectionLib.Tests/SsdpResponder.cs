/*
 * Fakes UPnP devices on this machine with two listeners that share the _devices array and BaseUrl.
 * A UDP socket on port 1900, joined to the SSDP multicast group on loopback, answers each M-SEARCH
 * with one response per device, and each response's LOCATION points at BaseUrl plus "deviceN.xml".
 * An HttpListener on a free loopback port maps N back to an index into _devices and serves that
 * device's description. The UDP side runs on a background thread and the HTTP side through chained
 * BeginGetContext callbacks. Dispose closes both, which makes their pending calls throw and ends
 * each loop.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace EAMDetectionLib.Tests
{
    /// <summary>
    /// Devices on this machine as a network sees them: answers SSDP searches that reach the
    /// multicast group on the loopback interface with one LOCATION per device, and serves each
    /// device's UPnP description over HTTP on 127.0.0.1.
    /// </summary>
    public sealed class SsdpResponder : IDisposable
    {
        private readonly Socket _udp;
        private readonly HttpListener _http = new HttpListener();
        /// <summary>
        /// A device whose model name is null is announced over SSDP but gets a 404 for its
        /// description.
        /// </summary>
        private readonly string[][] _devices; // usn, model name, serial
        private readonly Thread _udpThread;
        public readonly string BaseUrl;

        public SsdpResponder(params string[][] devices)
        {
            _devices = devices;
            // Binding to port 0 lets the OS pick a free port. The probe is stopped right away so
            // that HttpListener can take that port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            BaseUrl = "http://127.0.0.1:" + port + "/";
            _http.Prefixes.Add(BaseUrl);
            _http.Start();
            _http.BeginGetContext(Serve, null);

            _udp = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
            // ReuseAddress allows the bind to port 1900 even when another socket on the machine
            // already holds it.
            _udp.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            _udp.Bind(new IPEndPoint(IPAddress.Any, 1900));
            // The group is joined on the loopback interface, so searches multicast through
            // loopback reach this socket.
            _udp.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.AddMembership,
                new MulticastOption(IPAddress.Parse("239.255.255.250"), IPAddress.Loopback));
            // A background thread does not keep the process alive while it is blocked in
            // ReceiveFrom.
            _udpThread = new Thread(Answer) { IsBackground = true };
            _udpThread.Start();
        }

        private void Answer()
        {
            var buffer = new byte[4096];
            try
            {
                while (true)
                {
                    EndPoint from = new IPEndPoint(IPAddress.Any, 0);
                    int length = _udp.ReceiveFrom(buffer, ref from);
                    // Any datagram that is not a search, such as a NOTIFY, is ignored.
                    if (!Encoding.ASCII.GetString(buffer, 0, length).StartsWith("M-SEARCH")) continue;
                    for (int i = 0; i < _devices.Length; i++)
                    {
                        // For the device at index 1, LOCATION is BaseUrl followed by
                        // "device1.xml", and USN is "uuid:" plus its usn followed by
                        // "::upnp:rootdevice".
                        string answer = "HTTP/1.1 200 OK\r\nCACHE-CONTROL: max-age=1800\r\nST: upnp:rootdevice\r\n" +
                                        "USN: uuid:" + _devices[i][0] + "::upnp:rootdevice\r\nLOCATION: " + BaseUrl + "device" + i + ".xml\r\n\r\n";
                        // Each response is sent unicast back to the endpoint the search came from.
                        _udp.SendTo(Encoding.ASCII.GetBytes(answer), from);
                    }
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(IAsyncResult result)
        {
            HttpListenerContext context;
            try
            {
                // The next BeginGetContext is armed before this request is handled, so later
                // requests are still accepted. After Close, EndGetContext throws, and returning
                // here ends the chain.
                context = _http.EndGetContext(result);
                _http.BeginGetContext(Serve, null);
            }
            catch (Exception) { return; }
            string path = context.Request.Url.AbsolutePath;
            // The digits between "/device" and ".xml" become the index. For "/device1.xml" (12
            // characters), Substring(7, 12 - 7 - 4) gives "1".
            int index = int.Parse(path.Substring("/device".Length, path.Length - "/device".Length - ".xml".Length));
            string[] device = _devices[index];
            if (device[1] == null) // a device that does not serve its description
            {
                context.Response.StatusCode = 404;
                context.Response.Close();
                return;
            }
            // The description's UDN is "uuid:" plus the usn, and its presentationURL is relative
            // to the description's address.
            string xml = "<?xml version=\"1.0\"?><root xmlns=\"urn:schemas-upnp-org:device-1-0\">" +
                         "<specVersion><major>1</major><minor>0</minor></specVersion><device>" +
                         "<deviceType>urn:schemas-upnp-org:device:Basic:1</deviceType>" +
                         "<friendlyName>" + device[1] + " on the bench</friendlyName><manufacturer>Bench</manufacturer>" +
                         "<modelName>" + device[1] + "</modelName><modelNumber>7</modelNumber><serialNumber>" + device[2] + "</serialNumber>" +
                         "<UDN>uuid:" + device[0] + "</UDN><presentationURL>/index.html</presentationURL></device></root>";
            byte[] body = Encoding.UTF8.GetBytes(xml);
            context.Response.ContentType = "text/xml";
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }

        /// <summary>
        /// Closing both listeners ends the receive thread and the accept chain.
        /// </summary>
        public void Dispose()
        {
            _udp.Close();
            _http.Close();
        }
    }
}
