/*
 * Holds an elevation reply from the geo service: the coordinates, the gtopo30 height as Alt, and a
 * status object carrying a Message.
 */
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class Status
    {
        public string Message;
    }

    public class TopoResult
    {
        [JsonProperty(PropertyName = "gtopo30")]
        public double Alt { get; set; }

        [JsonProperty(PropertyName = "lat")]
        public double Lat { get; set; }

        [JsonProperty(PropertyName = "lng")]
        public double Lon { get; set; }

        [JsonProperty(PropertyName = "status")]
        public Status Status { get; set; }
    }
}
