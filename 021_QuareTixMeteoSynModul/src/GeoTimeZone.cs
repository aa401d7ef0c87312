/*
 * Json.NET target for the time zone reply, mapping gmtOffset to TZone and countryCode to Iso2;
 * GetTimeZone treats a non-null status as failure.
 */
using System;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class GeoTimeZone
    {
        [JsonProperty(PropertyName = "gmtOffset")]
        public Double TZone { get; set; }
         [JsonProperty(PropertyName = "countryCode")]
        public String Iso2 { get; set; }
         [JsonProperty(PropertyName = "status")]
         public Status Status { get; set; }
    }


}
