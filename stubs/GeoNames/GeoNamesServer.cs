// Stand-in for the geo names web service (postalCodeSearchJSON) that the project data page's ZIP look-up calls
// (011 Project/GeoNamesClient.cs, Project/GeoServices.cs): answers on 127.0.0.1 from a small table of places,
// filtered by postal code (or its start), place name (or its start) and country, at most maxRows entries.
// Run alone: GeoNames.exe [port] prints the base address to put into the appSetting GeoNamesUrl.
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;

namespace GeoNames
{
    public sealed class GeoNamesServer : IDisposable
    {
        private sealed class Place
        {
            public string Country, PostalCode, Name, AdminCode1, AdminName1; public double Lat, Lon;
        }

        /// <summary>
        /// The search answers only from these nine fixed places, whereas the public GeoNames
        /// postalCodeSearchJSON service searches its whole postal code database, so any postal code
        /// or place name not listed here gives an empty postalCodes array instead of a match.
        /// </summary>
        private static readonly Place[] Places =
        {
            new Place { Country = "DE", PostalCode = "10115", Name = "Berlin", AdminCode1 = "BE", AdminName1 = "Berlin", Lat = 52.532, Lon = 13.384 },
            new Place { Country = "DE", PostalCode = "20095", Name = "Hamburg", AdminCode1 = "HH", AdminName1 = "Hamburg", Lat = 53.551, Lon = 10.0 },
            new Place { Country = "DE", PostalCode = "50667", Name = "Köln", AdminCode1 = "NW", AdminName1 = "Nordrhein-Westfalen", Lat = 50.938, Lon = 6.957 },
            new Place { Country = "DE", PostalCode = "79098", Name = "Freiburg im Breisgau", AdminCode1 = "BW", AdminName1 = "Baden-Württemberg", Lat = 47.995, Lon = 7.85 },
            new Place { Country = "DE", PostalCode = "80331", Name = "München", AdminCode1 = "BY", AdminName1 = "Bayern", Lat = 48.137, Lon = 11.575 },
            new Place { Country = "AT", PostalCode = "1010", Name = "Wien", AdminCode1 = "09", AdminName1 = "Wien", Lat = 48.208, Lon = 16.373 },
            new Place { Country = "CH", PostalCode = "3011", Name = "Bern", AdminCode1 = "BE", AdminName1 = "Bern", Lat = 46.948, Lon = 7.447 },
            new Place { Country = "FR", PostalCode = "75001", Name = "Paris", AdminCode1 = "11", AdminName1 = "Île-de-France", Lat = 48.862, Lon = 2.336 },
            new Place { Country = "US", PostalCode = "94103", Name = "San Francisco", AdminCode1 = "CA", AdminName1 = "California", Lat = 37.773, Lon = -122.411 },
        };

        private readonly HttpListener _listener = new HttpListener();
        private readonly Thread _thread;

        /// <summary>Starts serving on http://127.0.0.1:port/ (port 0: a free one).</summary>
        public GeoNamesServer(int port = 0)
        {
            for (int attempt = 0; ; attempt++)
            {
                Port = port != 0 ? port : new Random().Next(20000, 60000);
                try
                {
                    _listener.Prefixes.Clear();
                    _listener.Prefixes.Add(BaseUrl);
                    _listener.Start();
                    break;
                }
                catch (HttpListenerException) when (port == 0 && attempt < 20)
                {
                }
            }
            _thread = new Thread(Serve) { IsBackground = true, Name = "GeoNames" };
            _thread.Start();
        }

        public int Port { get; private set; }

        /// <summary>Value for the appSetting GeoNamesUrl.</summary>
        public string BaseUrl => "http://127.0.0.1:" + Port + "/";

        public void Dispose()
        {
            _listener.Close();
        }

        public static void Main(string[] args)
        {
            using (var server = new GeoNamesServer(args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 0))
            {
                Console.WriteLine(server.BaseUrl);
                Console.ReadLine();
            }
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
                int status = 200;
                string body;
                try
                {
                    body = context.Request.Url.AbsolutePath.TrimEnd('/').EndsWith("/postalCodeSearchJSON", StringComparison.OrdinalIgnoreCase)
                        ? Search(HttpUtility.ParseQueryString(context.Request.Url.Query))
                        : null;
                    if (body == null)
                    {
                        status = 404;
                        body = "{\"status\":{\"message\":\"not found\",\"value\":404}}";
                    }
                }
                catch (Exception ex)
                {
                    status = 400;
                    body = "{\"status\":{\"message\":" + Str(ex.Message) + ",\"value\":400}}";
                }
                byte[] bytes = Encoding.UTF8.GetBytes(body);
                context.Response.StatusCode = status;
                context.Response.ContentType = "application/json; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        /// <summary>
        /// The stub never reads a username parameter and answers requests without one, while the
        /// public GeoNames web service needs a username on every request and answers with an error
        /// status when it is missing.
        /// </summary>
        private static string Search(NameValueCollection q)
        {
            string postalCode = q["postalcode"], postalStart = q["postalcode_startsWith"];
            string placeName = q["placename"], placeStart = q["placename_startsWith"];
            string country = q["country"];
            if (string.IsNullOrEmpty(postalCode) && string.IsNullOrEmpty(postalStart)
                && string.IsNullOrEmpty(placeName) && string.IsNullOrEmpty(placeStart))
            {
                throw new ArgumentException("missing parameter postalcode or placename");
            }
            int maxRows = int.TryParse(q["maxRows"], NumberStyles.Integer, CultureInfo.InvariantCulture, out int rows) && rows > 0 ? rows : 10;
            var found = Places.Where(p =>
                    (string.IsNullOrEmpty(country) || string.Equals(p.Country, country, StringComparison.OrdinalIgnoreCase))
                    && (string.IsNullOrEmpty(postalCode) || p.PostalCode == postalCode.Trim())
                    && (string.IsNullOrEmpty(postalStart) || p.PostalCode.StartsWith(postalStart.Trim(), StringComparison.Ordinal))
                    && (string.IsNullOrEmpty(placeName) || p.Name.IndexOf(placeName.Trim(), StringComparison.OrdinalIgnoreCase) >= 0)
                    && (string.IsNullOrEmpty(placeStart) || p.Name.StartsWith(placeStart.Trim(), StringComparison.OrdinalIgnoreCase)))
                .Take(maxRows)
                .Select(p => "{\"postalCode\":" + Str(p.PostalCode) + ",\"placeName\":" + Str(p.Name)
                    + ",\"countryCode\":" + Str(p.Country) + ",\"lat\":" + N(p.Lat) + ",\"lng\":" + N(p.Lon)
                    + ",\"adminCode1\":" + Str(p.AdminCode1) + ",\"adminName1\":" + Str(p.AdminName1) + "}");
            return "{\"postalCodes\":[" + string.Join(",", found) + "]}";
        }

        private static string Str(string s) => s == null ? "null" : "\"" + s.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";

        private static string N(double d) => d.ToString("R", CultureInfo.InvariantCulture);
    }
}
