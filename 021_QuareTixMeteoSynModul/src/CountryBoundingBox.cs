/*
 * Deserialization target for one country entry of a JSON result. Newtonsoft.Json fills the
 * country's name, two-letter code and capital, and the west, north, east and south edges of its
 * bounding box, using the property names given in the attributes.
 */
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class CountryBoundingBox
    {
        [JsonProperty(PropertyName = "countryName")]
        public string Name { get; set; }

        [JsonProperty(PropertyName = "West")]
        public double West { get; set; }

        [JsonProperty(PropertyName = "North")]
        public double North { get; set; }

        [JsonProperty(PropertyName = "East")]
        public double East { get; set; }

        [JsonProperty(PropertyName = "South")]
        public double South { get; set; }

        [JsonProperty(PropertyName = "countryCode")]
        public string Iso2 { get; set; }

        [JsonProperty(PropertyName = "capital")]
        public string Capital { get; set; }
    }
}
