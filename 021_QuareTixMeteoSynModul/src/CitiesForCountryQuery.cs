/*
 * Fetches the Locations rows whose Country column equals the Country property, ordered by name,
 * with the value bound as parameter @0. Set Country before calling Execute.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class CitiesForCountryQuery
    {
        private readonly PetaPoco.Database _db;

        public CitiesForCountryQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public string Country { get; set; }

        public List<Location> Execute()
        {
            return _db.Fetch<Location>("select * from Locations WHERE Country =@0 ORDER BY name", Country);
        }
    }
}
