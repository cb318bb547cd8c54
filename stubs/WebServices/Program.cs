// Stand-in for the MCEGold SOAP web services server (the server the configuration tool 011_Utility tests on its server
// connection page through belmemex.util.clsISOAP). A small HTTP server on this machine answering SOAP 1.1 calls
// (POST, namespace http://tempuri.org/) in the form clsISOAP sends and the page reads: the response element
// <method>Response holds <method>Result, whose text is an XML document, and the out parameter <Message>.
// Methods:
//   testConnection                  <response> results (1 = connected), db_version, message, security (the connection
//                                   file's security number), payload_size (AES key size), authentication_mode;
//                                   with security 1 (X509) the document is signed (enveloped XML signature) with the
//                                   server's certificate, which goes with it, as the page reads the server's
//                                   certificate from it. The certificate is made on the first start (server.pfx in the
//                                   data folder, a self-signed RSA key).
//   getWebServicesMCEGoldVersion    <response> results, mcegold_version, message
// Any other method is answered with a SOAP fault (HTTP 500, faultstring).
// The answers come from its settings file WebServices.xml in the data folder, read on every call (written with the
// defaults below when missing): <settings><mcegold_version/><db_version/><security/><payload_size/><authentication_mode/></settings>
// Command line: --port N (default 8096), --address A (default 127.0.0.1), --data DIR (default data beside the program).
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace WebServicesStandIn
{
    public static class Program
    {
        const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        const string Tempuri = "http://tempuri.org/";
        static string _settings;
        static X509Certificate2 _certificate;

        public static int Main(string[] args)
        {
            string address = "127.0.0.1";
            int port = 8096;
            string data = Path.Combine(AppContext.BaseDirectory, "data");
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--address") address = args[++i];
                else if (args[i] == "--data") data = Path.GetFullPath(args[++i]);
            }
            Directory.CreateDirectory(data);
            _settings = Path.Combine(data, "WebServices.xml");
            if (!File.Exists(_settings))
                new XElement("settings",
                    new XElement("mcegold_version", "1040.0.0"),
                    new XElement("db_version", "1040.0.0"),
                    new XElement("security", "0"),
                    new XElement("payload_size", "256"),
                    new XElement("authentication_mode", "0")).Save(_settings);
            string pfx = Path.Combine(data, "server.pfx");
            if (!File.Exists(pfx))
                using (RSA key = RSA.Create(2048))
                {
                    var request = new CertificateRequest("CN=MCEGold web services stand-in", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                    using (X509Certificate2 made = request.CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddYears(5)))
                        File.WriteAllBytes(pfx, made.Export(X509ContentType.Pfx));
                }
            _certificate = X509CertificateLoader.LoadPkcs12FromFile(pfx, null);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("Web services stand-in listening on http://" + address + ":" + port + "/, settings " + _settings);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.Tasks.Task.Run(() => Answer(context));
            }
        }

        static void Answer(HttpListenerContext context)
        {
            string text;
            try
            {
                XDocument request;
                using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                    request = XDocument.Parse(reader.ReadToEnd());
                XElement call = request.Root.Element(XName.Get("Body", Soap))?.FirstNode as XElement
                                ?? throw new InvalidOperationException("No SOAP body.");
                string method = call.Name.LocalName;
                XElement settings = XDocument.Load(_settings).Root;
                XElement result;
                if (method == "testConnection")
                    result = new XElement("response",
                        new XElement("results", "1"),
                        new XElement("db_version", (string)settings.Element("db_version")),
                        new XElement("message", "Connected"),
                        new XElement("security", (string)settings.Element("security")),
                        new XElement("payload_size", (string)settings.Element("payload_size")),
                        new XElement("authentication_mode", (string)settings.Element("authentication_mode")));
                else if (method == "getWebServicesMCEGoldVersion")
                    result = new XElement("response",
                        new XElement("results", "1"),
                        new XElement("mcegold_version", (string)settings.Element("mcegold_version")),
                        new XElement("message", ""));
                else
                    throw new InvalidOperationException("Unknown web method " + method + ".");
                string answer = result.ToString(SaveOptions.DisableFormatting);
                if (method == "testConnection" && (string)settings.Element("security") == "1")
                    answer = Signed(answer);
                XNamespace t = Tempuri;
                text = Envelope(new XElement(t + method + "Response",
                    new XElement(t + method + "Result", answer),
                    new XElement(t + "Message", "")));
                context.Response.StatusCode = 200;
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                text = Envelope(new XElement(XName.Get("Fault", Soap),
                    new XElement("faultcode", "soap:Server"),
                    new XElement("faultstring", ex.Message)));
                context.Response.StatusCode = 500;
            }
            byte[] body = Encoding.UTF8.GetBytes(text);
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }

        // The document with its enveloped signature appended to the root, the certificate in KeyInfo.
        static string Signed(string xml)
        {
            var document = new XmlDocument();
            document.LoadXml(xml);
            var signed = new SignedXml(document) { SigningKey = _certificate.GetRSAPrivateKey() };
            var reference = new Reference("");
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            signed.AddReference(reference);
            var info = new KeyInfo();
            info.AddClause(new KeyInfoX509Data(_certificate));
            signed.KeyInfo = info;
            signed.ComputeSignature();
            document.DocumentElement.AppendChild(document.ImportNode(signed.GetXml(), true));
            return document.OuterXml;
        }

        static string Envelope(XElement content) =>
            "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
            new XElement(XName.Get("Envelope", Soap), new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(XName.Get("Body", Soap), content)).ToString(SaveOptions.DisableFormatting);
    }
}
