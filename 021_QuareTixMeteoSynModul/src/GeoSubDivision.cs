/*
 * Json.NET target that maps countryCode to Country and adminName1 to State; GetCountrySubDivision
 * fills it.
 */
using System;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class GeoSubDivision
    {
        [JsonProperty(PropertyName = "countryCode")]
        public String Country { get; set; }
        [JsonProperty(PropertyName = "adminName1")]
        public String State { get; set; }    
    }

}
