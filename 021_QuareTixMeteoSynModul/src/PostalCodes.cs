/*
 * Receives one postal code entry from the geo service's JSON and maps its short field names onto
 * readable properties.
 */
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class PostalCodes
    {
        [JsonProperty(PropertyName = "countryCode")]
        public string CountryCode { get; set; }

        [JsonProperty(PropertyName = "lat")]
        public double Lat { get; set; }

        /// <summary>
        /// placeName fills Location, which the adapter copies to Location.Name.
        /// </summary>
        [JsonProperty(PropertyName = "placeName")]
        public string Location { get; set; }

        /// <summary>
        /// The service sends longitude as lng, read as a number like lat.
        /// </summary>
        [JsonProperty(PropertyName = "lng")]
        public double Lon { get; set; }

        [JsonProperty(PropertyName = "adminName1")]
        public string State { get; set; }

        [JsonProperty(PropertyName = "postalCode")]
        public string ZipCode { get; set; }

        [JsonProperty(PropertyName = "adminCode1")]
        public string adminCode1 { get; set; }

        [JsonProperty(PropertyName = "adminName2")]
        public string adminName2 { get; set; }

        [JsonProperty(PropertyName = "adminName3")]
        public string adminName3 { get; set; }
    }
}
