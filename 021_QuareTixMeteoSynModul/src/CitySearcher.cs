/*
 * Looks up places through a geo web service: it builds a search URI from a configured base
 * address, downloads the JSON answer, deserializes it into geonames records and wraps each record
 * as a Location. One overload returns every hit as a list. The other passes only the first hit to
 * a callback. Errors in download or parsing are caught: the list overload then returns null, and
 * the callback overload raises a notice and calls the handler with null.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using QuareTix.MeteoSynModul.Properties;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class CitySearcher
    {
        public Uri GetCountryCodeSearchUri(string country, string city)
        {
            // Country and city fill the {0} and {1} slots, e.g. "DEU" and "Berlin" give the base
            // address followed by "/searchcity/DEU/Berlin".
            string latLonUrl = Properties.Settings.Default.GeoServices + "/searchcity/{0}/{1}";
            var locationUri = new Uri(string.Format(latLonUrl, country, city));
            return locationUri;
        }

        public IList<Location> SearchLocationFor(string country, string plz)
        {
            var proxyWeb = new ProxyfiedWebclient();
            // UTF-8 decoding keeps place names with non-ASCII letters intact.
            proxyWeb.Encoding = Encoding.UTF8;

            try
            {
                var searchResult = proxyWeb.DownloadString(GetCountryCodeSearchUri(country, plz));
                var result = JsonConvert.DeserializeObject<CitySearchResult>(searchResult);
                IList<Location> results = GetLocationsFromResult(result);
                return results;

            }
            catch (Exception)
            {
                // Null, not an empty list, marks a failed lookup, so callers must check for null
                // before using the result.
                return null;
            }
        }

        public void SearchLocationFor(string country, string city, CityCodeSearchResultHandler resultHandler)
        {
            var proxyWeb = new ProxyfiedWebclient();


            try
            {
                var searchResult = proxyWeb.DownloadString(GetCountryCodeSearchUri(country, city));
                var result = JsonConvert.DeserializeObject<CitySearchResult>(searchResult);
                // location is the first hit, or null when the array is empty, so the handler
                // receives null both for "no hit" and, from the catch below, for a failure.
                resultHandler(result.location);
            }
            catch (Exception)
            {
                DomainEvents.Raise(new Notice { Message = Resources.RS_WebserviceNotAvailable });
                resultHandler(null);
            }
        }

        /// <summary>
        /// Callback used by the asynchronous-style overload; it is called exactly once per search
        /// from the code shown.
        /// </summary>
        public delegate void CityCodeSearchResultHandler(Location loc);

        private void CitySearchCompleted(object sender, DownloadStringCompletedEventArgs e)
        {
            var result = JsonConvert.DeserializeObject<CitySearchResult>(e.Result);

            if (result.geonames.Length > 0)
            {
                Location m = result.location;
                MessageBus<CitySearchResult>.Instance.SendMessage(this, result);
            }
        }

        private IList<Location> GetLocationsFromResult(CitySearchResult loc)
        {
            IList<Location> locations = new List<Location>();
            foreach (var geo in loc.geonames)
            {
                locations.Add(new CitySearchToLocationAdapter(geo));
            }
            return locations;
        }
    }

    internal class CitySearchResult
    {
        public Geonames[] geonames { get; set; }

        public Location location
        {
            get
            {
                // Only the first entry is used; any further hits are ignored by this property.
                if (geonames.Length > 0)
                {
                    return new CitySearchToLocationAdapter(geonames[0]);
                }
                return null;
            }
        }
    }

    internal class CitySearchToLocationAdapter : Location
    {
        /// <summary>
        /// Every adapter gets a new random ID, so the same place found twice yields two locations
        /// with different IDs.
        /// </summary>
        public CitySearchToLocationAdapter(Geonames geonames)
        {
            Name = geonames.name;
            Lat = geonames.Lat;
            Lon = geonames.Lon;
            Country = geonames.CountryCode;
            ID = Guid.NewGuid();
        }
    }

    public class Geonames
    {
        /// <summary>
        /// The JSON uses lowercase keys and "lng" for longitude; these attributes map them onto the
        /// properties.
        /// </summary>
        [JsonProperty(PropertyName = "countryCode")]
        public string CountryCode { get; set; }

        [JsonProperty(PropertyName = "lat")]
        public double Lat { get; set; }

        [JsonProperty(PropertyName = "lng")]
        public double Lon { get; set; }

        [JsonProperty(PropertyName = "name")]
        public String name { get; set; }
    }
}
