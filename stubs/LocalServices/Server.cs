// Stand-in for the vendor's web services: a small HTTP server on 127.0.0.1 that answers the SOAP
// calls of the program's web service proxies (the Server_* namespaces) and serves the files it
// offers for download. Operations are in Services.cs.
// Usage: mono LocalServices.exe [--port 8731] [--data DIR] [--files DIR]
//   --data  where it keeps what it is sent (usage sessions, accounts, uploaded plans, registrations)
//   --files what it offers: files/updates/<ProductId>/<Version>/<file>, files/samples/<EditionId>/...
//           (default: LocalServicesFiles beside this program, which ships two samples and redirects.txt)
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace LocalServices
{
    public sealed partial class Server : IDisposable
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        readonly HttpListener listener = new HttpListener();
        readonly object gate = new object();
        readonly string dataFolder, filesFolder;

        public int Port { get; }
        public string Url => "http://127.0.0.1:" + Port + "/";

        /// <summary>Port 0 takes a free loopback port.</summary>
        public Server(int port, string dataFolder, string filesFolder)
        {
            if (port == 0)
            {
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
            }
            Port = port;
            this.dataFolder = Path.GetFullPath(dataFolder);
            this.filesFolder = Path.GetFullPath(filesFolder);
            Directory.CreateDirectory(this.dataFolder);
            Directory.CreateDirectory(this.filesFolder);
            listener.Prefixes.Add(Url);
            LoadAccounts();
        }

        public void Start()
        {
            listener.Start();
            new Thread(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext context;
                    try { context = listener.GetContext(); } catch { return; }
                    ThreadPool.QueueUserWorkItem(_ => Handle(context));
                }
            }) { IsBackground = true }.Start();
        }

        public void Dispose() => listener.Close();

        void Handle(HttpListenerContext c)
        {
            try
            {
                string path = Uri.UnescapeDataString(c.Request.Url.AbsolutePath);
                if (c.Request.HttpMethod == "POST") AnswerSoap(c);
                else if (path.StartsWith("/files/")) ServeFile(c, filesFolder, path.Substring(7));
                else if (path.StartsWith("/plans/")) ServeFile(c, PlansFolder, path.Substring(7));
                else c.Response.StatusCode = 404;
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e);
                try { c.Response.StatusCode = 500; } catch { }
            }
            finally { c.Response.Close(); }
        }

        void AnswerSoap(HttpListenerContext c)
        {
            XElement call = XDocument.Load(c.Request.InputStream).Root.Element(Soap + "Body").Elements().First();
            XNamespace ns = call.Name.Namespace;
            string op = call.Name.LocalName;
            XElement body;
            try
            {
                object result;
                lock (gate) result = Invoke(op, call, ns);
                body = new XElement(ns + (op + "Response"));
                if (result != null) body.Add(new XElement(ns + (op + "Result"), result));
            }
            catch (ClientFault f)
            {
                c.Response.StatusCode = 500;
                body = new XElement(Soap + "Fault",
                    new XElement("faultcode", "soap:Client"),
                    new XElement("faultstring", f.Message),
                    new XElement("detail", new XElement("Error", new XElement("ErrorMessage", f.Message))));
            }
            var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XElement(Soap + "Body", body));
            byte[] bytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + envelope.ToString(SaveOptions.DisableFormatting));
            c.Response.ContentType = "text/xml; charset=utf-8";
            c.Response.ContentLength64 = bytes.Length;
            c.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        static void ServeFile(HttpListenerContext c, string root, string relative)
        {
            string full = Path.GetFullPath(Path.Combine(root, relative));
            if (full != root && !full.StartsWith(root + Path.DirectorySeparatorChar)) { c.Response.StatusCode = 404; return; }
            byte[] bytes;
            if (File.Exists(full))
            {
                bytes = File.ReadAllBytes(full);
                c.Response.ContentType = "application/octet-stream";
            }
            else if (Directory.Exists(full))
            {
                var list = Directory.GetFileSystemEntries(full).Select(Path.GetFileName).OrderBy(n => n)
                    .Select(n => "<li><a href=\"" + Uri.EscapeDataString(n) + (Directory.Exists(Path.Combine(full, n)) ? "/" : "") + "\">" + WebUtility.HtmlEncode(n) + "</a></li>");
                bytes = Encoding.UTF8.GetBytes("<html><body><ul>" + string.Concat(list) + "</ul></body></html>");
                c.Response.ContentType = "text/html; charset=utf-8";
            }
            else { c.Response.StatusCode = 404; return; }
            c.Response.ContentLength64 = bytes.Length;
            c.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        /// <summary>Answered as a SOAP client fault whose detail holds Error/ErrorMessage.</summary>
        sealed class ClientFault : Exception
        {
            public ClientFault(string message) : base(message) { }
        }

        static int Main(string[] args)
        {
            int port = 8731;
            string data = "LocalServicesData", files = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalServicesFiles");
            for (int i = 0; i < args.Length; i += 2)
            {
                string value = i + 1 < args.Length ? args[i + 1] : null;
                if (value != null && args[i] == "--port") port = int.Parse(value);
                else if (value != null && args[i] == "--data") data = value;
                else if (value != null && args[i] == "--files") files = value;
                else
                {
                    Console.Error.WriteLine("usage: LocalServices.exe [--port 8731] [--data DIR] [--files DIR]");
                    return 2;
                }
            }
            using (var server = new Server(port, data, files))
            {
                server.Start();
                Console.WriteLine("Listening on " + server.Url + " (data: " + server.dataFolder + ", files: " + server.filesFolder + ")");
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
