/*
 * Receives the geonames array of a JSON response as CountryBoundingBox objects during
 * Newtonsoft.Json deserialization.
 */
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class CountryBoundingBoxSearchResult
    {
        [JsonProperty(PropertyName = "geonames")]
        public CountryBoundingBox[] CountryBoundings { get; set; }
    }
}
