/*
 * Looks up a place by country and postal code at the configured geo web service and turns the JSON
 * reply into a Location. GetPostalCodeSearchUri builds the request address for every lookup. Each
 * search downloads synchronously, deserializes into PostalCodeSearchResult and takes the first
 * postal code through PostalCodeToLocationAdapter. On any exception the searches raise a Notice
 * that the web service is unavailable and yield null.
 */
using System.Text;
using QuareTix.MeteoSynModul.Properties;
using System;
using System.Net;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace QuareTix.MeteoSynModul
{
    public class PostalCodeSearchResult
    {
        public Location location
        {
            get
            {
                // Only the first match is used; an empty array gives null, and a reply without
                // postalCodes leaves the array null, so this throws.
                if (postalCodes.Length > 0) return new PostalCodeToLocationAdapter(postalCodes[0]);
                return null;
            }
        }

        public PostalCodes[] postalCodes { get; set; }

    }

    class PostalCodeToLocationAdapter : Location
    {
        /// <summary>
        /// Copies the service fields onto Location; for example, placeName becomes Name and
        /// postalCode becomes PCode.
        /// </summary>
        public PostalCodeToLocationAdapter(PostalCodes postalCode)
        {
            Name = postalCode.Location;
            Country = postalCode.CountryCode;
            Lat = postalCode.Lat;
            Lon = postalCode.Lon;
            PCode = postalCode.ZipCode;
            State = postalCode.State;
        }
    }

    public class PostalCodeSearch
    {
        public delegate void PostalCodeSearchResultHandler(Location loc);

        public PostalCodeSearchResult GetPostalCodeSearchResult(string country, string plz)
        {
            var webClient = new ProxyfiedWebclient { Encoding = System.Text.Encoding.UTF8 };
            string sJson;
            
            try
            {
                sJson = webClient.DownloadString(GetPostalCodeSearchUri(country, plz));
                return JsonConvert.DeserializeObject<PostalCodeSearchResult>(sJson);
            }
            catch(Exception e)
            {
                DomainEvents.Raise(new Notice { Message = Resources.RS_WebserviceNotAvailable });
                return null;            
            }
        }

        public Uri GetPostalCodeSearchUri(string country, string plz)
        {
            // For country DE and code 80331, the address is the GeoServices setting followed by
            // /searchpostalcodesforcountry/DE/80331.
            var uri = Settings.Default.GeoServices + "/searchpostalcodesforcountry/{0}/{1}";
            var result = new Uri(string.Format(uri, country, plz));
            return result;
        }

        public void SearchLocationFor(string country, string plz, PostalCodeSearchResultHandler resultHandler)
        {
            var webClient = new ProxyfiedWebclient { Encoding = System.Text.Encoding.UTF8 };
            string sJson;

            try
            {
                sJson = webClient.DownloadString(GetPostalCodeSearchUri(country, plz));
                var result = JsonConvert.DeserializeObject<PostalCodeSearchResult>(sJson);
                // An exception thrown by resultHandler itself also lands in the catch, so the
                // handler is then called a second time with null.
                resultHandler(result.location);
            }
            catch (Exception e)
            {
                DomainEvents.Raise(new Notice { Message = Resources.RS_WebserviceNotAvailable });
                resultHandler(null);
            }
        }

        public Location SearchLocationFor(string country, string plz)
        {
            var webClient = new ProxyfiedWebclient { Encoding = System.Text.Encoding.UTF8 };
            string sJson;

            try
            {
                sJson = webClient.DownloadString(GetPostalCodeSearchUri(country, plz));
                var result = JsonConvert.DeserializeObject<PostalCodeSearchResult>(sJson);
                return result.location;
                
            }
            catch (Exception e)
            {
                DomainEvents.Raise(new Notice { Message = Resources.RS_WebserviceNotAvailable });
                return null;
            }
        }

        /// <summary>
        /// Publishes the result on the message bus only when it holds at least one postal code;
        /// e.Result throws if the download ended with an error.
        /// </summary>
        private void PostCodeSearchCompleted(object sender, DownloadStringCompletedEventArgs e)
        {
            var result = JsonConvert.DeserializeObject<PostalCodeSearchResult>(e.Result);

            if (result.postalCodes.Length > 0)
            {
				var location = result.location;
				MessageBus<PostalCodeSearchResult>.Instance.SendMessage(this, result);
            }
        }
    }
}
