// Stand-in for the update host of the main program (011 Updater/UpdaterWithWebClient.cs, ReadWebFileDelphiKs):
// answers GET <host>/updater80/update.ashx?id=&version=&database=&database_date=&language= on 127.0.0.1 with the
// <update> XML the program reads, comparing the caller's release and database with the ones this server offers,
// and serves the offered files from a folder under /downloads/. No licence check (the program's active path has none).
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace UpdateServer
{
    public sealed class UpdateServer : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly Thread _thread;

        /// <param name="port">0 picks a free port.</param>
        /// <param name="release">Release offered, e.g. "5.1.0".</param>
        /// <param name="database">Database version offered, e.g. "3.5".</param>
        /// <param name="databaseDate">Date of the offered database.</param>
        /// <param name="filesDir">Folder whose files are served under /downloads/ (installer, database); may be null.</param>
        public UpdateServer(int port, string release, string database, DateTime databaseDate, string filesDir)
        {
            Release = release;
            Database = database;
            DatabaseDate = databaseDate;
            FilesDir = filesDir;
            Port = port == 0 ? FreePort() : port;
            _listener.Prefixes.Add(Host + "/");
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true };
            _thread.Start();
        }

        public int Port { get; }
        public string Release { get; set; }
        public string Database { get; set; }
        public DateTime DatabaseDate { get; set; }
        public string FilesDir { get; set; }
        public string InstallerName { get; set; } = "setup.exe";
        public string DatabaseFileName { get; set; } = "database.sdf";

        /// <summary>What the program takes as its update host (--host argument or host.xml).</summary>
        public string Host => "http://127.0.0.1:" + Port.ToString(CultureInfo.InvariantCulture);

        private static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    Answer(context);
                }
                catch (Exception)
                {
                    context.Response.StatusCode = 500;
                }
                finally
                {
                    context.Response.Close();
                }
            }
        }

        private void Answer(HttpListenerContext context)
        {
            var path = context.Request.Url.AbsolutePath;
            if (path.Equals("/updater80/update.ashx", StringComparison.OrdinalIgnoreCase))
            {
                var q = context.Request.QueryString;
                var body = Encoding.UTF8.GetBytes(UpdateXml(q["version"], q["database"], q["database_date"]).ToString());
                context.Response.ContentType = "text/xml; charset=utf-8";
                context.Response.OutputStream.Write(body, 0, body.Length);
                return;
            }
            if (path.StartsWith("/downloads/", StringComparison.OrdinalIgnoreCase) && FilesDir != null)
            {
                var file = Path.Combine(FilesDir, Path.GetFileName(Uri.UnescapeDataString(path.Substring("/downloads/".Length))));
                if (File.Exists(file))
                {
                    var data = File.ReadAllBytes(file);
                    context.Response.ContentType = "application/octet-stream";
                    context.Response.ContentLength64 = data.Length;
                    context.Response.OutputStream.Write(data, 0, data.Length);
                    return;
                }
            }
            context.Response.StatusCode = 404;
        }

        /// <summary>The answer for a caller with this release, database version and database date (Unix seconds).</summary>
        public XElement UpdateXml(string version, string database, string databaseDate)
        {
            var newRelease = IsNewer(Release, version);
            long callerDate;
            var newDatabase = IsNewer(Database, database)
                || (long.TryParse(databaseDate, NumberStyles.Integer, CultureInfo.InvariantCulture, out callerDate)
                    && callerDate < (long)(DatabaseDate - new DateTime(1970, 1, 1)).TotalSeconds);
            return new XElement("update",
                new XElement("database_update", newDatabase ? "TRUE" : "FALSE"),
                new XElement("release_update", newRelease ? "TRUE" : "FALSE"),
                new XElement("update_url", Host + "/downloads/" + InstallerName),
                new XElement("database_url", Host + "/downloads/" + DatabaseFileName),
                new XElement("version", "FALSE"),
                new XElement("update_info", newRelease ? "Release " + Release : newDatabase ? "Database " + Database : string.Empty),
                new XElement("license_info", string.Empty));
        }

        /// <summary>True when the offered version is above the caller's (dotted numbers; unreadable caller versions count as older).</summary>
        private static bool IsNewer(string offered, string caller)
        {
            Version o, c;
            if (!Version.TryParse(Dotted(offered), out o))
            {
                return false;
            }
            return !Version.TryParse(Dotted(caller), out c) || o > c;
        }

        private static string Dotted(string v)
        {
            v = (v ?? string.Empty).Trim();
            return v.Contains(".") ? v : v + ".0";
        }

        public void Dispose()
        {
            _listener.Close();
        }

        /// <summary>UpdateServer [--port N] [--release 5.1.0] [--database 3.5] [--files dir]: serves until Enter.</summary>
        public static void Main(string[] args)
        {
            string Arg(string name, string fallback)
            {
                var i = Array.IndexOf(args, name);
                return i >= 0 && i + 1 < args.Length ? args[i + 1] : fallback;
            }
            using (var server = new UpdateServer(int.Parse(Arg("--port", "0"), CultureInfo.InvariantCulture), Arg("--release", "0.0"),
                Arg("--database", "0.0"), DateTime.Today, Arg("--files", null)))
            {
                Console.WriteLine(server.Host);
                Console.ReadLine();
            }
        }
    }
}
