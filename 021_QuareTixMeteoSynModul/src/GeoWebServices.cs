/*
 * Answers geographic questions about a point by calling a REST service whose base address comes
 * from Properties.Settings.Default.GeoServices, downloading the reply with ProxyfiedWebclient and
 * deserializing it with Json.NET. The public IGeoPoint methods only forward Lat and Lon to private
 * methods that build the URL and parse the reply. Most failures are recorded in _lastErrorMessage
 * and _resultIsOk instead of thrown, but in GetBoundings and GetCountryCode exceptions reach the
 * caller. All calls share both fields, so they describe whichever call set them last.
 */
using System;
using System.Globalization;
using Newtonsoft.Json;


namespace QuareTix.MeteoSynModul
{
    public class GeoWebServices:IGeoWebServices
    {
        private string _lastErrorMessage;
        /// <summary>
        /// Starts false. GetAltitude and GetTimeZone set it to true on success, while FindNearBy
        /// and GetCountrySubDivision set it only on failure, so after they succeed it keeps an
        /// earlier value.
        /// </summary>
        private bool _resultIsOk;

        public string LastErrorMessage
        {
            get { return _lastErrorMessage; }
        }

        public bool ResultIsOk
        {
            get { return _resultIsOk; }
        }




        /// <summary>
        /// IGeoWebservices
        /// </summary>


        public Near FindNearBy(IGeoPoint geoPoint)
        {
            return FindNearBy(geoPoint.Lat, geoPoint.Lon);
        }

        public double GetAltitude(IGeoPoint geoPoint)
        {
            return GetAltitude(geoPoint.Lat, geoPoint.Lon);
        }

        public CountryBoundingBox[] GetBoxForCountry(string iso2)
        {
            return GetBoundings(iso2);
        }

        public CountryBoundingBox[] GetBoxesForAllCountries()
        {
            // Passes an empty code, so the URL ends in /Boundings/.
            return GetBoundings(string.Empty);
        }

        public string GetCountryCode(IGeoPoint geoPoint)
        {
            return GetCountryCode(geoPoint.Lat, geoPoint.Lon);
        }

        public GeoSubDivision GetCountrySubDivision(IGeoPoint geoPoint)
        {
            return GetCountrySubDivision(geoPoint.Lat, geoPoint.Lon);
        }

        public double GetTimeZone(IGeoPoint geoPoint)
        {
            return GetTimeZone(geoPoint.Lat, geoPoint.Lon);
        }

        private static string FindNearByUrl(double lat, double lon)
        {
            // InvariantCulture keeps a decimal point in the path whatever the machine's culture,
            // so 47.5 and 8.25 give .../FindNearBy/47.5/8.25.
            string url = string.Format(CultureInfo.InvariantCulture, Properties.Settings.Default.GeoServices + "/FindNearBy/{0}/{1}", lat, lon);
            return url;
        }

        private static String GetLocationUrl(double lat, double lon)
        {
            string url = String.Format(CultureInfo.InvariantCulture, Properties.Settings.Default.GeoServices + "/CountrySubdivision/{0}/{1}", lat, lon);
            return url;
        }


        private Near FindNearBy(double lat, double lon)
        {
            string url = FindNearByUrl(lat, lon);
            try
            {
                var wc = new ProxyfiedWebclient();
                var uri = new Uri(url);
                string response = wc.DownloadString(uri);

                var result = JsonConvert.DeserializeObject<Near>(response);


                return result;

            }
            catch (Exception ex)
            {
                _lastErrorMessage = ex.Message;
                _resultIsOk = false;
                // Null marks failure; LastErrorMessage holds the reason.
                return null;
            }
        }

        private double GetAltitude(double lat, double lon)
        {
            try
            {
                var wc = new ProxyfiedWebclient();
                
                var uri=GetTopoSearchUri(lat, lon);

                string response = wc.DownloadString(uri);

                var result = JsonConvert.DeserializeObject<TopoResult>(response);
                // A reply with a status object is an error reported by the service, so its message
                // is kept. Both failure paths return -999.0, so ResultIsOk, not the value, tells
                // failure from a real altitude.
                if (result.Status == null)
                {
                    _resultIsOk = true;
                    return result.Alt;
                }
                else
                {
                    _resultIsOk = false;
                    _lastErrorMessage = result.Status.Message;
                    return -999.0;
                }
            }
            catch (Exception ex)
            {
                _lastErrorMessage = ex.Message;
                _resultIsOk = false;
                return -999.0;
            }
        }
        
        private CountryBoundingBox[] GetBoundings(string iso2)
        {
     
            var wc = new ProxyfiedWebclient();
            
            // There is no try/catch here: a download or parse failure propagates and leaves the
            // status fields untouched.
            string url = string.Format(Properties.Settings.Default.GeoServices + "/Boundings/{0}", iso2);

            string response = wc.DownloadString(url);


            var result = JsonConvert.DeserializeObject<CountryBoundingBoxSearchResult>(response);
            return result.CountryBoundings;


        }

        private String GetCountryCode(double lat, double lon)
        {
            string url = string.Format(CultureInfo.InvariantCulture, Properties.Settings.Default.GeoServices + "/CountryCode/{0}/{1}", lat, lon);
            var wc = new ProxyfiedWebclient();
            // Line breaks are trimmed, so CH\r\n becomes CH; anything still longer than two
            // characters, such as a three-letter code, yields an empty string.
            var m = wc.DownloadString(url).Trim('\n');
            var iso3 = m.Trim('\r');
            if (iso3.Length>2)
            {
                return String.Empty;
            }
            return iso3;
        }
        
        private GeoSubDivision GetCountrySubDivision(double lat, double lon)
        {
            string url = GetLocationUrl(lat, lon);
            try
            {
                var wc = new ProxyfiedWebclient();
                var uri = new Uri(url);
                string response = wc.DownloadString(uri);

                var result = JsonConvert.DeserializeObject<GeoSubDivision>(response);


                return result;

            }
            catch (Exception ex)
            {
                _lastErrorMessage = ex.Message;
                _resultIsOk = false;
                return null;
            }

        }
        private double GetTimeZone(double lat, double lon)
        {
            try
            {
                var wc = new ProxyfiedWebclient();
                var uri = GetTimeZoneUri(lat, lon);
                string response = wc.DownloadString(uri);

                var result = JsonConvert.DeserializeObject<GeoTimeZone>(response);

                // Uses the same status check as GetAltitude: a non-null Status is a service error,
                // and -999.0 is returned on both failure paths.
                if (result.Status == null)
                {
                    _resultIsOk = true;
                    return result.TZone;
                }
                else
                {
                    _resultIsOk = false;
                    _lastErrorMessage = result.Status.Message;
                    return -999.0;
                }
            }
            catch (Exception ex)
            {
                _lastErrorMessage = ex.Message;
                _resultIsOk = false;
                return -999.0;
            }
        }


        /// <summary>
        /// Builds .../timezone/lat/lon with InvariantCulture; new Uri throws UriFormatException if
        /// the configured base does not form an absolute URI, and the catch in GetTimeZone records
        /// it.
        /// </summary>
        private Uri GetTimeZoneUri(double lat, double lon)
        {
            var uri = new Uri(string.Format(CultureInfo.InvariantCulture,
                Properties.Settings.Default.GeoServices + "/timezone/{0}/{1}", lat, lon));
            return uri;


        }

        private Uri GetTopoSearchUri(double lat, double lon)
        {


           var uri = new Uri( string.Format(CultureInfo.InvariantCulture, Properties.Settings.Default.GeoServices + "/topo/{0}/{1}", lat, lon));


            return uri;
        }

    }
}
