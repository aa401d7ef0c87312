// Host of our own for the calculation web service: Mono's xsp4 crashes at start here. It serves
// the site (by default the folder of this program, which holds PvsolWebService.asmx, Web.config,
// DataBaseDir and bin/) through ASP.NET's own runtime on 127.0.0.1 at the port given.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace QuareTix.PV.Web.Host
{
    /// <summary>
    /// Entry point that builds the ASP.NET host and then keeps the process alive while requests are
    /// served on other threads.
    /// </summary>
    public static class Program
    {
        /// <summary>
        /// Returns 2 with a usage line if the first argument is missing or not an integer;
        /// otherwise it never returns, because it sleeps forever once the server has started.
        /// </summary>
        public static int Main(string[] args)
        {
            int port;
            if (args.Length < 1 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: mono QuareTix.PV.Web.Host.exe <port> [siteDir]");
                return 2;
            }
            // A relative siteDir is resolved against the current directory. Without it, the site
            // is the folder this program was started from.
            string siteDir = args.Length > 1 ? Path.GetFullPath(args[1]) : AppDomain.CurrentDomain.BaseDirectory;

            // CreateApplicationHost builds a new ASP.NET application domain rooted at siteDir and
            // mapped to virtual path "/". The new domain loads Server's assembly from the site, so
            // that assembly has to be findable there. The returned value is a proxy into that
            // domain; the cast works because Server derives from MarshalByRefObject.
            var server = (Server)ApplicationHost.CreateApplicationHost(typeof(Server), "/", siteDir);
            server.Start(port);
            Console.WriteLine("Listening on http://127.0.0.1:" + port + "/Web/PvsolWebService.asmx");
            // The listener loop runs on a background thread, which does not keep the process
            // alive, so this thread must stay blocked or the process would exit.
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }

    /// <summary>Lives in the ASP.NET application domain and hands each HTTP request to HttpRuntime.</summary>
    public class Server : MarshalByRefObject
    {
        private HttpListener listener;

        /// <summary>
        /// Returning null gives the remoting lease no expiry, so the Server behind Main's proxy is
        /// not disconnected while Main sleeps.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        public void Start(int port)
        {
            listener = new HttpListener();
            // Only loopback requests to this port are accepted; the prefix must end in '/' for
            // HttpListener.
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(() =>
            {
                // GetContext blocks until a request arrives. Each request is queued to the thread
                // pool so that a slow request does not hold up accepting the next one.
                while (listener.IsListening)
                {
                    HttpListenerContext context = listener.GetContext();
                    // context is declared inside the loop, so each queued closure captures its own
                    // request.
                    ThreadPool.QueueUserWorkItem(_ => HttpRuntime.ProcessRequest(new ListenerWorkerRequest(context)));
                }
            }) { IsBackground = true }.Start();
        }
    }

    /// <summary>One HttpListener request as seen by ASP.NET; the response is buffered and sent at the end.</summary>
    public class ListenerWorkerRequest : SimpleWorkerRequest
    {
        private readonly HttpListenerContext context;
        private readonly byte[] body;
        private readonly MemoryStream response = new MemoryStream();

        /// <summary>
        /// The base class gets the path without its leading '/' and the query without its '?'.
        /// Output goes to TextWriter.Null because ASP.NET writes the response through
        /// SendResponseFromMemory. The whole request body is read here, so every body-length method
        /// answers from it.
        /// </summary>
        public ListenerWorkerRequest(HttpListenerContext context)
            : base(context.Request.Url.AbsolutePath.TrimStart('/'), context.Request.Url.Query.TrimStart('?'), TextWriter.Null)
        {
            this.context = context;
            using (var input = new MemoryStream())
            {
                context.Request.InputStream.CopyTo(input);
                body = input.ToArray();
            }
        }

        public override string GetHttpVerbName() { return context.Request.HttpMethod; }
        // The base class takes only the part before the first '/' as the page; pages in folders
        // (Web/PvsolWebService.asmx) need the whole path.
        public override string GetUriPath() { return context.Request.Url.AbsolutePath; }
        public override string GetFilePath() { return context.Request.Url.AbsolutePath; }
        /// <summary>
        /// An empty path info means the whole path is treated as the file.
        /// </summary>
        public override string GetPathInfo() { return ""; }
        public override string GetRawUrl() { return context.Request.RawUrl; }

        /// <summary>
        /// Maps the URL path below the application's physical root. For example,
        /// "/Web/PvsolWebService.asmx" becomes AppDomainAppPath combined with
        /// "Web/PvsolWebService.asmx", with '/' replaced by the platform separator.
        /// </summary>
        public override string GetFilePathTranslated()
        {
            return Path.Combine(HttpRuntime.AppDomainAppPath, context.Request.Url.AbsolutePath.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        }

        public override string GetServerName() { return context.Request.Url.Host; }
        public override int GetLocalPort() { return context.Request.LocalEndPoint.Port; }
        public override string GetRemoteAddress() { return context.Request.RemoteEndPoint.Address.ToString(); }
        public override byte[] GetPreloadedEntityBody() { return body; }
        public override int GetPreloadedEntityBodyLength() { return body.Length; }
        public override int GetTotalEntityBodyLength() { return body.Length; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        /// <summary>
        /// The header index is turned into its standard name and then looked up in the listener's
        /// headers.
        /// </summary>
        public override string GetKnownRequestHeader(int index) { return context.Request.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return context.Request.Headers[name]; }

        /// <summary>
        /// Passes on only the headers that have no known index, each as a {name, value} pair.
        /// </summary>
        public override string[][] GetUnknownRequestHeaders()
        {
            return context.Request.Headers.AllKeys.Where(k => GetKnownRequestHeaderIndex(k) < 0)
                .Select(k => new[] { k, context.Request.Headers[k] }).ToArray();
        }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            context.Response.StatusCode = statusCode;
            context.Response.StatusDescription = statusDescription;
        }

        /// <summary>
        /// Known headers go through the same name filter as unknown ones.
        /// </summary>
        public override void SendKnownResponseHeader(int index, string value)
        {
            SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value);
        }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            // Length and connection handling belong to HttpListener.
            if (name == "Content-Length" || name == "Transfer-Encoding" || name == "Connection" || name == "Keep-Alive")
            {
                return;
            }
            context.Response.AddHeader(name, value);
        }

        /// <summary>
        /// Nothing is sent here; the bytes collect in the buffer until the final flush.
        /// </summary>
        public override void SendResponseFromMemory(byte[] data, int length)
        {
            response.Write(data, 0, length);
        }

        /// <summary>
        /// Non-final flushes are ignored. The final flush sets Content-Length from the buffer size,
        /// writes the buffer and closes the response, which completes the request.
        /// </summary>
        public override void FlushResponse(bool finalFlush)
        {
            if (finalFlush)
            {
                context.Response.ContentLength64 = response.Length;
                response.WriteTo(context.Response.OutputStream);
                context.Response.Close();
            }
        }
    }
}
