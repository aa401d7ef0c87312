/*
 * Json.NET targets for the nearby lookup: the geonames array fills Nears, and Country returns the
 * first entry's countryCode, or xxx when that array is null or empty.
 */
using System;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class Near
    {
        [JsonProperty(PropertyName = "geonames")]
        public Nears[] Nears { get; set; }

        public String Country
        {
            get
            {
                if (Nears == null || Nears.Length == 0)
                {
                    return "xxx";
                }
                else
                {
                    return Nears[0].Country;
                }
            }
        }
    }

    public class Nears
    {
        [JsonProperty(PropertyName = "countryCode")]
        public String Country { get; set; }
    }

}
