/*
 * Pairs one location with a list of nearby locations; that list is null until it is set.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public class MapApiLocation
    {
        public MapApiLocation(Location loc)
        {
            location = loc;
        }

        public Location location { get; set; }
        public IList<Location> nearest { get; set; }
    }
}
