// Stand-in for Mono's XSP web server (xsp4) as the host of an ASP.NET (System.Web) web application: the Debian build of
// XSP for Mono 6.8 stops at its start (TypeLoadException: Mono.Security.Protocol.Tls.PrivateKeySelectionCallback). It
// does XSP's part: makes the application's domain (System.Web.Hosting.ApplicationHost, the site folder as its root, so
// Global.asax, Web.config and bin/ are the application's own) and hands each HTTP request taken on 127.0.0.1 to
// HttpRuntime with its verb, path, query, headers and body, then writes back the status, headers and body.
// Command line: [--root <site folder>] (default: the folder above this program's bin) [--port N] (default 8090)
// [--address A] (default 127.0.0.1).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Web;
using System.Web.Hosting;

namespace AspNetHost
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."));
            string address = "127.0.0.1";
            int port = 8090;
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--root") root = Path.GetFullPath(args[++i]);
                else if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--address") address = args[++i];
            }
            // The application is always mounted at the virtual path "/", unlike XSP, whose
            // --applications option can map other virtual paths to other folders.
            var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", root);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("ASP.NET host listening on http://" + address + ":" + port + "/, site " + root);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.ThreadPool.QueueUserWorkItem(_ => Serve(host, context));
            }
        }

        static void Serve(Host host, HttpListenerContext context)
        {
            try
            {
                HttpListenerRequest request = context.Request;
                byte[] body;
                using (var ms = new MemoryStream()) { request.InputStream.CopyTo(ms); body = ms.ToArray(); }
                var headers = new List<string>();
                foreach (string name in request.Headers.AllKeys) headers.Add(name + "\n" + request.Headers[name]);
                string[] answerHeaders;
                int status;
                byte[] answer = host.Process(request.HttpMethod, request.Url.AbsolutePath, request.Url.Query.TrimStart('?'),
                    headers.ToArray(), body, request.RemoteEndPoint.Address.ToString(), out status, out answerHeaders);
                context.Response.StatusCode = status;
                foreach (string header in answerHeaders)
                {
                    int cut = header.IndexOf('\n');
                    string name = header.Substring(0, cut), value = header.Substring(cut + 1);
                    if (name.Equals("Content-Length", StringComparison.OrdinalIgnoreCase) || name.Equals("Transfer-Encoding", StringComparison.OrdinalIgnoreCase)) continue;
                    if (name.Equals("Content-Type", StringComparison.OrdinalIgnoreCase)) context.Response.ContentType = value;
                    else context.Response.AddHeader(name, value);
                }
                context.Response.ContentLength64 = answer.Length;
                context.Response.OutputStream.Write(answer, 0, answer.Length);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { context.Response.StatusCode = 500; } catch (InvalidOperationException) { }
            }
            finally
            {
                try { context.Response.Close(); } catch (Exception) { }
            }
        }
    }

    /// <summary>Lives in the application's domain and runs each request there.</summary>
    public class Host : MarshalByRefObject
    {
        public override object InitializeLifetimeService() => null;

        public byte[] Process(string verb, string path, string query, string[] headers, byte[] body, string remote,
                              out int status, out string[] answerHeaders)
        {
            var worker = new Request(verb, path, query, headers, body, remote);
            HttpRuntime.ProcessRequest(worker);
            worker.Done.WaitOne();
            status = worker.Status;
            answerHeaders = worker.AnswerHeaders.ToArray();
            return worker.Answer.ToArray();
        }
    }

    /// <summary>One request as System.Web reads it, and the answer it writes.</summary>
    public class Request : SimpleWorkerRequest
    {
        readonly string _verb, _path, _query, _remote;
        readonly Dictionary<string, string> _headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        readonly byte[] _body;
        public readonly System.Threading.ManualResetEvent Done = new System.Threading.ManualResetEvent(false);
        public int Status = 200;
        public readonly List<string> AnswerHeaders = new List<string>();
        public readonly MemoryStream Answer = new MemoryStream();

        public Request(string verb, string path, string query, string[] headers, byte[] body, string remote)
            : base(path.TrimStart('/'), query, new StringWriter())
        {
            _verb = verb; _path = path; _query = query; _body = body; _remote = remote;
            foreach (string header in headers)
            {
                int cut = header.IndexOf('\n');
                _headers[header.Substring(0, cut)] = header.Substring(cut + 1);
            }
        }

        public override string GetHttpVerbName() => _verb;
        public override string GetUriPath() => _path;
        public override string GetRawUrl() => _query.Length > 0 ? _path + "?" + _query : _path;
        public override string GetQueryString() => _query;
        public override string GetRemoteAddress() => _remote;
        public override string GetKnownRequestHeader(int index)
        {
            string value;
            return _headers.TryGetValue(GetKnownRequestHeaderName(index), out value) ? value : null;
        }
        public override string GetUnknownRequestHeader(string name)
        {
            string value;
            return _headers.TryGetValue(name, out value) ? value : null;
        }
        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new List<string[]>();
            foreach (var pair in _headers)
                if (GetKnownRequestHeaderIndex(pair.Key) < 0) list.Add(new[] { pair.Key, pair.Value });
            return list.ToArray();
        }
        public override byte[] GetPreloadedEntityBody() => _body;
        public override int GetPreloadedEntityBodyLength() => _body.Length;
        public override int GetTotalEntityBodyLength() => _body.Length;
        public override bool IsEntireEntityBodyIsPreloaded() => true;
        public override int ReadEntityBody(byte[] buffer, int size) => 0;

        /// <summary>
        /// The status description System.Web passes is dropped, and only the code reaches the
        /// HttpListener response, so the client gets HttpListener's default reason phrase rather
        /// than the one XSP would send.
        /// </summary>
        public override void SendStatus(int statusCode, string statusDescription) { Status = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { AnswerHeaders.Add(GetKnownResponseHeaderName(index) + "\n" + value); }
        public override void SendUnknownResponseHeader(string name, string value) { AnswerHeaders.Add(name + "\n" + value); }
        public override void SendResponseFromMemory(byte[] data, int length) { Answer.Write(data, 0, length); }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var file = File.OpenRead(filename)) { file.Position = offset; var buffer = new byte[length]; int n = file.Read(buffer, 0, buffer.Length); Answer.Write(buffer, 0, n); }
        }
        /// <summary>
        /// Flushes do nothing, because the whole answer stays buffered in Answer until
        /// EndOfRequest. A page that flushes part of its output early therefore does not reach the
        /// client early, as it would from XSP.
        /// </summary>
        public override void FlushResponse(bool finalFlush) { }
        public override void EndOfRequest() { Done.Set(); }
    }
}
