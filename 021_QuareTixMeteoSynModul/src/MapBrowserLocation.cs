/*
 * Parses a "lat#lon" string into a new Location named New, reading numbers with a dot as decimal
 * separator; for example, "47.5#8.7" gives Lat 47.5 and Lon 8.7, and input without '#' throws.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public class MapBrowserLocation
    {
        public MapBrowserLocation(string osm)
        {
            city = new Location();
            
            var osmCords = osm.Split('#');
            city.Lat = Convert.ToDouble(osmCords[0], System.Globalization.CultureInfo.InvariantCulture);
            city.Lon = Convert.ToDouble(osmCords[1], System.Globalization.CultureInfo.InvariantCulture);

            city.Name = @"New";
        }

        public Location city { get; set; }
    }
}
