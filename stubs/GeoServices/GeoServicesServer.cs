// Stand-in for the map server and the geo web services of the location picker (021 GeoWebServices.cs, PostalCodeSearch.cs,
// CitySearcher.cs, WebHelper.cs): answers their requests on 127.0.0.1 from a small table of countries and places.
// Country = the smallest country box holding the point, time zone = that country's, altitude: none (no elevation data).
using System;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;

namespace GeoServices
{
    public sealed class GeoServicesServer : IDisposable
    {
        private sealed class CountryBox
        {
            public string Iso2, Name; public double West, East, North, South, TZone;
            public bool Holds(double lat, double lon) => lat >= South && lat <= North && lon >= West && lon <= East;
            public double Area => (East - West) * (North - South);
        }

        private sealed class Place
        {
            public string Iso2, PostalCode, Name, State; public double Lat, Lon;
        }

        private static readonly CountryBox[] Countries =
        {
            new CountryBox { Iso2 = "DE", Name = "Germany", West = 5.87, East = 15.04, North = 55.06, South = 47.27, TZone = 1 },
            new CountryBox { Iso2 = "AT", Name = "Austria", West = 9.53, East = 17.16, North = 49.02, South = 46.37, TZone = 1 },
            new CountryBox { Iso2 = "CH", Name = "Switzerland", West = 5.96, East = 10.49, North = 47.81, South = 45.82, TZone = 1 },
            new CountryBox { Iso2 = "FR", Name = "France", West = -5.14, East = 9.56, North = 51.09, South = 41.33, TZone = 1 },
            new CountryBox { Iso2 = "IT", Name = "Italy", West = 6.63, East = 18.52, North = 47.09, South = 35.49, TZone = 1 },
            new CountryBox { Iso2 = "ES", Name = "Spain", West = -9.3, East = 4.33, North = 43.79, South = 36.0, TZone = 1 },
        };

        private static readonly Place[] Places =
        {
            new Place { Iso2 = "DE", PostalCode = "10115", Name = "Berlin", State = "Berlin", Lat = 52.532, Lon = 13.384 },
            new Place { Iso2 = "DE", PostalCode = "20095", Name = "Hamburg", State = "Hamburg", Lat = 53.551, Lon = 10.0 },
            new Place { Iso2 = "DE", PostalCode = "50667", Name = "Köln", State = "Nordrhein-Westfalen", Lat = 50.938, Lon = 6.957 },
            new Place { Iso2 = "DE", PostalCode = "79098", Name = "Freiburg im Breisgau", State = "Baden-Württemberg", Lat = 47.995, Lon = 7.85 },
            new Place { Iso2 = "DE", PostalCode = "80331", Name = "München", State = "Bayern", Lat = 48.137, Lon = 11.575 },
            new Place { Iso2 = "AT", PostalCode = "1010", Name = "Wien", State = "Wien", Lat = 48.208, Lon = 16.373 },
            new Place { Iso2 = "CH", PostalCode = "3011", Name = "Bern", State = "Bern", Lat = 46.948, Lon = 7.447 },
        };

        private readonly HttpListener _listener = new HttpListener();
        private readonly Thread _thread;

        /// <summary>Starts serving on http://127.0.0.1:port/ (port 0: a free one).</summary>
        public GeoServicesServer(int port = 0)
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
            _thread = new Thread(Serve) { IsBackground = true, Name = "GeoServices" };
            _thread.Start();
        }

        public int Port { get; private set; }

        public string BaseUrl => "http://127.0.0.1:" + Port + "/";

        /// <summary>Value for the setting GeoServices.</summary>
        public string GeoServicesUrl => BaseUrl + "geoservices";

        /// <summary>Value for the setting MapUrl.</summary>
        public string MapUrl => BaseUrl + "map/";

        public void Dispose()
        {
            _listener.Close();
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
                string type = "application/json";
                string body;
                try
                {
                    body = Answer(Uri.UnescapeDataString(context.Request.Url.AbsolutePath).Trim('/').Split('/'), ref type);
                    if (body == null)
                    {
                        status = 404;
                        body = "not found";
                    }
                }
                catch (Exception ex)
                {
                    status = 400;
                    body = ex.Message;
                }
                byte[] bytes = Encoding.UTF8.GetBytes(body);
                context.Response.StatusCode = status;
                context.Response.ContentType = type + "; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        private static double Num(string s) => double.Parse(s, CultureInfo.InvariantCulture);

        private static string Str(string s) => s == null ? "null" : "\"" + s.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";

        private static string N(double d) => d.ToString("R", CultureInfo.InvariantCulture);

        private static CountryBox CountryAt(double lat, double lon) =>
            Countries.Where(c => c.Holds(lat, lon)).OrderBy(c => c.Area).FirstOrDefault();

        private static string Answer(string[] p, ref string type)
        {
            if (p.Length >= 1 && p[0] == "map")
            {
                if (p.Length >= 2 && p[1] == "connection")
                {
                    type = "text/plain";
                    return "success";
                }
                type = "text/html";
                return "<html><body><p>Map page stand-in: the map pages are not part of this program.</p></body></html>";
            }
            if (p.Length < 2 || p[0] != "geoservices")
                return null;
            string op = p[1].ToLowerInvariant();
            if (op == "searchpostalcodesforcountry" && p.Length == 4)
            {
                var found = Places.Where(x => string.Equals(x.Iso2, p[2], StringComparison.OrdinalIgnoreCase) && x.PostalCode.StartsWith(p[3]));
                return "{\"postalCodes\":[" + string.Join(",", found.Select(x => "{\"countryCode\":" + Str(x.Iso2) + ",\"postalCode\":" + Str(x.PostalCode) +
                    ",\"placeName\":" + Str(x.Name) + ",\"adminName1\":" + Str(x.State) + ",\"lat\":" + N(x.Lat) + ",\"lng\":" + N(x.Lon) + "}")) + "]}";
            }
            if (op == "searchcity" && p.Length == 4)
            {
                var found = Places.Where(x => string.Equals(x.Iso2, p[2], StringComparison.OrdinalIgnoreCase) && x.Name.StartsWith(p[3], StringComparison.OrdinalIgnoreCase));
                return "{\"geonames\":[" + string.Join(",", found.Select(x => "{\"countryCode\":" + Str(x.Iso2) + ",\"name\":" + Str(x.Name) +
                    ",\"lat\":" + N(x.Lat) + ",\"lng\":" + N(x.Lon) + "}")) + "]}";
            }
            if (op == "boundings" && p.Length >= 2)
            {
                var boxes = Countries.Where(c => p.Length < 3 || p[2].Length == 0 || string.Equals(c.Iso2, p[2], StringComparison.OrdinalIgnoreCase));
                return "{\"CountryBoundings\":[" + string.Join(",", boxes.Select(c => "{\"countryCode\":" + Str(c.Iso2) + ",\"countryName\":" + Str(c.Name) +
                    ",\"west\":" + N(c.West) + ",\"east\":" + N(c.East) + ",\"north\":" + N(c.North) + ",\"south\":" + N(c.South) + "}")) + "]}";
            }
            // Every answer below comes from the two small tables: the country is the smallest
            // rectangular box holding the point, and findnearby and countrysubdivision pick the
            // listed place with the least sum of latitude and longitude differences, however far
            // away it lies.
            if (p.Length != 4)
                return null;
            double lat = Num(p[2]), lon = Num(p[3]);
            CountryBox country = CountryAt(lat, lon);
            switch (op)
            {
                case "countrycode":
                    type = "text/plain";
                    return country == null ? "ERR" : country.Iso2;
                case "countrysubdivision":
                    var near = country == null ? null : Places.Where(x => x.Iso2 == country.Iso2).OrderBy(x => Math.Abs(x.Lat - lat) + Math.Abs(x.Lon - lon)).FirstOrDefault();
                    return country == null ? "{\"status\":{\"message\":\"no country at this point\"}}"
                        : "{\"countryCode\":" + Str(country.Iso2) + ",\"countryName\":" + Str(country.Name) + ",\"adminName1\":" + Str(near?.State) + "}";
                case "findnearby":
                    return "{\"geonames\":[" + string.Join(",", Places.OrderBy(x => Math.Abs(x.Lat - lat) + Math.Abs(x.Lon - lon)).Take(1)
                        .Select(x => "{\"countryCode\":" + Str(x.Iso2) + ",\"name\":" + Str(x.Name) + ",\"lat\":" + N(x.Lat) + ",\"lng\":" + N(x.Lon) + "}")) + "]}";
                case "timezone":
                    return country == null ? "{\"status\":{\"message\":\"no time zone at this point\"}}"
                        : "{\"gmtOffset\":" + N(country.TZone) + ",\"countryCode\":" + Str(country.Iso2) + "}";
                // No height is ever returned here; every point gets only a status message, so
                // callers see the case of a service without elevation data.
                case "topo":
                    return "{\"status\":{\"message\":\"no elevation data in the stand-in\"}}";
            }
            return null;
        }
    }

    public static class Program
    {
        /// <summary>GeoServices.exe [port]: serves until Enter is pressed (or forever without a console input).</summary>
        public static void Main(string[] args)
        {
            using (var server = new GeoServicesServer(args.Length > 0 ? int.Parse(args[0]) : 51880))
            {
                Console.WriteLine("MapUrl      = " + server.MapUrl);
                Console.WriteLine("GeoServices = " + server.GeoServicesUrl);
                if (Console.ReadLine() == null)
                    Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
