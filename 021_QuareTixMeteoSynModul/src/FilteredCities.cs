/*
 * Builds a list of the cities whose PCode starts with the search text or whose Name contains it,
 * both compared upper-cased. Searching "ber" keeps Berlin, and each city is added at most once.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public class FilteredCities : List<Location>
    {
        public FilteredCities(List<Location> cities, string search)
        {
            string strSearch = search.ToUpper();
            foreach (Location l in cities)
            {
                if (l.PCode != null && l.PCode.ToUpper().StartsWith(strSearch))
                    Add(l);
                else if (l.Name.ToUpper().Contains(strSearch))
                    Add(l);
            }
        }
    }
}
