/*
 * Two list types filter locations when they are built. One keeps the cities of a given state,
 * matched without regard to case. The other keeps the locations that lie strictly inside a border
 * given by its south-west and north-east corners.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.MeteoSynModul
{
    public class CitiesForState : List<Location>
    {
        public CitiesForState(List<Location> cities, String state)
        {
            string STATE = state.ToUpper();
            List<Location> temp = cities.Where(c => !String.IsNullOrEmpty(c.State) && c.State.ToUpper().Equals(STATE)).ToList();

            AddRange(temp);
            // When no city matches the state, the whole input is added instead, so the result is
            // empty only if the input is empty.
            if (Count == 0)
            {
                AddRange(cities);
            }
        }
    }

    public class CitiesInBorder : List<Location>
    {
        private readonly Border _border;
        private readonly List<Location> _temp = new List<Location>();

        public CitiesInBorder(IEnumerable<Location> cities, Border border)
        {
            _border = border;
            _temp = new List<Location>();
            foreach (Location loc in cities)
            {
                AddToTempIfNear(loc);
            }
            AddRange(_temp);
        }

        private void AddToTempIfNear(Location next)
        {
            // All four comparisons are strict, so a location lying exactly on an edge of the
            // border is left out.
            if (next.Lat < _border.ne.lat
                && next.Lat > _border.sw.lat
                && next.Lon > _border.sw.lon
                && next.Lon < _border.ne.lon)
            {
                _temp.Add(next);
            }
        }
    }
}
