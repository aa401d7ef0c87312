/*
 * Returns the distinct state values of locations in the country set in Country, sorted by state.
 * The country is bound as parameter @0.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class StatesForCountryQuery
    {
        private readonly PetaPoco.Database _db;

        public StatesForCountryQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public string Country { get; set; }

        public List<string> Execute()
        {
            return _db.Fetch<string>("select distinct state from locations WHERE Country =@0 ORDER BY state", Country);
        }
    }
}
